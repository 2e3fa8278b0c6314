Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Controls
    ''' <summary>
    ''' Wraps one BackgroundWorker and one progress dialog for a single run. Completion disposes
    ''' both, so each task needs a new runner.
    ''' </summary>
    Public Class BackgroundTaskRunner
        Private FBackgroundTaskState As BackgroundTaskState
        Private FBackgroundTaskDialog As ProgressBarDialog
        Private FBackgroundWorker As BackgroundWorker
        Private FDoWorkEventArgs As DoWorkEventArgs

        Public Property IsRunning As Boolean

        Public ReadOnly Property IsProgressVisible As Boolean
            Get
                Return FBackgroundTaskDialog.Visible
            End Get
        End Property

        Public Property ProgressTitle As String
            Get
                Return FBackgroundTaskDialog.lblTitle.Text
            End Get
            Set(value As String)
                FBackgroundTaskDialog.lblTitle.Text = value
            End Set
        End Property

        Public Property ProgressSubtitle As String
            Get
                Return FBackgroundTaskDialog.lblSubTitle.Text
            End Get
            Set(value As String)
                FBackgroundTaskDialog.lblSubTitle.Text = value
            End Set
        End Property

        Public Property ProgressBarText As String
            Get
                Return FBackgroundTaskDialog.lblProgress.Text
            End Get
            Set(value As String)
                FBackgroundTaskDialog.lblProgress.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this has no effect before StartTask, after completion or cancel, while the
        ''' dialog is hidden, or when the value is unchanged.
        ''' </summary>
        Public Property ProgressBarValue As Integer
            Get
                Return FBackgroundTaskDialog.ProgressBar.Value
            End Get
            Set(value As Integer)
                ' Se não estiver executando, cancela o processo
                If Not (Me.IsRunning) Then
                    Return
                End If

                ' Se a janela do ProgressBar não estiver visivel, cancela o processo
                If Not (Me.IsProgressVisible) Then
                    Return
                End If

                ' Se a posição for a mesma, cancela o processo
                If (FBackgroundTaskDialog.ProgressBar.Value = value) Then
                    Return
                End If

                ' Muda a posição do ProgressBar e gera Evento de mudança de progresso. The work
                ' handler sets this from its own thread, so the bar is changed on the dialog's.
                FBackgroundTaskDialog.Invoke(Sub() FBackgroundTaskDialog.ProgressBar.Value = value)
                ' No UserState is passed, so the default handler takes the plain percentage
                ' branch.
                FBackgroundWorker.ReportProgress(value)
            End Set
        End Property

        ' Construtor (configura tela de progresso)
        Public Sub New(
    ADescription As String,
    ABackgroundTaskState As BackgroundTaskState,
    ADoWorkHandler As DoWorkEventHandler,
    Optional AProgressHandler As ProgressChangedEventHandler = Nothing,
    Optional ACompletedHandler As RunWorkerCompletedEventHandler = Nothing)

            ' Carrega a classe Estado
            FBackgroundTaskState = ABackgroundTaskState

            ' Carrega classe de BackGround
            FBackgroundWorker = New BackgroundWorker() With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
            ' Added before the caller's handler so the DoWorkEventArgs is captured before the work
            ' starts. CancelTask needs it to set Cancel.
            AddHandler FBackgroundWorker.DoWork, AddressOf SetupDoWorkEventArgs
            AddHandler FBackgroundWorker.DoWork, ADoWorkHandler
            If (AProgressHandler IsNot Nothing) Then
                AddHandler FBackgroundWorker.ProgressChanged, AProgressHandler
            Else
                ' A caller-supplied progress handler replaces this one, so the dialog is then
                ' updated only by the caller.
                AddHandler FBackgroundWorker.ProgressChanged, AddressOf ProgressChanged
            End If
            If (ACompletedHandler IsNot Nothing) Then
                ' Added before the internal handler, so the caller still sees IsRunning True and
                ' the dialog not yet disposed.
                AddHandler FBackgroundWorker.RunWorkerCompleted, ACompletedHandler
            End If
            AddHandler FBackgroundWorker.RunWorkerCompleted, AddressOf RunWorkerCompleted

            ' Carrega tela de progresso
            FBackgroundTaskDialog = New ProgressBarDialog(ADescription) With {.Minimizable = True}
            AddHandler FBackgroundTaskDialog.ProgressingTaskCanceled, AddressOf ProgressingTaskCanceled
        End Sub

        Private Sub SetupDoWorkEventArgs(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
            FDoWorkEventArgs = e
        End Sub

        Public Sub StartTask()
            IsRunning = True
            ' The state object reaches the work handler as e.Argument.
            FBackgroundWorker.RunWorkerAsync(FBackgroundTaskState)
        End Sub

        ' Para Processamento
        Public Sub CancelTask()
            Me.IsRunning = False
            If (FDoWorkEventArgs IsNot Nothing) Then
                FDoWorkEventArgs.Cancel = True
            End If
            FBackgroundWorker.CancelAsync()
            ' CancellationPending is True here because cancellation is supported, so the work
            ' handler sees Interromper set and is expected to stop on it.
            FBackgroundTaskState.Interromper = FBackgroundWorker.CancellationPending
            ' Pumps messages so that RunWorkerCompleted, raised on the UI thread, can run. A plain
            ' wait would never end when called from the UI thread. Returns only after the work
            ' handler returns.
            While (FBackgroundWorker.IsBusy)
                Application.DoEvents()
            End While
        End Sub

        ' Mostra o progresso atual
        Public Sub ShowCurrentProgress(AModal As Boolean, Optional AMdiParent As Form = Nothing)

            ' Se o objeto já tiver sido destruido, cancela o comando
            If FBackgroundTaskDialog.IsDisposed Then
                ' After completion the dialog is disposed, so this returns silently.
                Return
            End If

            If AModal Then
                FBackgroundTaskDialog.Minimizable = False
                ' Blocks until the dialog is closed, normally by RunWorkerCompleted.
                FBackgroundTaskDialog.ShowDialog()
                FBackgroundTaskDialog.Dispose()
            Else
                FBackgroundTaskDialog.Minimizable = True
                FBackgroundTaskDialog.MdiParent = AMdiParent
                FBackgroundTaskDialog.Show()
            End If
        End Sub

        ' Esconde Tela
        Public Sub HideCurrentProgress()
            FBackgroundTaskDialog.Hide()
        End Sub

        ' Progresso atualizado
        Private Sub ProgressChanged(sender As Object, e As ProgressChangedEventArgs)

            ' Se a janela não estiver visível, cancela o comando
            If Not FBackgroundTaskDialog.Visible Then
                Return
            End If

            ' A BackgroundTaskState passed as UserState overrides the reported percentage with its
            ' own counts.
            Dim LBackgroundTaskState As BackgroundTaskState = TryCast(e.UserState, BackgroundTaskState)

            ' Bloca atualização para acelerar
            FBackgroundTaskDialog.SuspendLayout()

            ' Atualiza ProgressBar
            If (LBackgroundTaskState Is Nothing) Then
                ' Mensagem de Atualização
                FBackgroundTaskDialog.ProgressBar.Value = e.ProgressPercentage
                ' The value must lie within the bar's Minimum and Maximum or the assignment
                ' throws.
                FBackgroundTaskDialog.lblProgress.Text = e.ProgressPercentage.ToString() & "% Concluído"
                FBackgroundTaskDialog.lblSubTitle.Visible = False
            Else
                ' Mensagem de Atualização
                FBackgroundTaskDialog.ProgressBar.Value = LBackgroundTaskState.Progresso
                FBackgroundTaskDialog.lblProgress.Text = LBackgroundTaskState.Progresso.ToString() & "% Concluído"
                ' With 3 of 10 done this shows "Processando Item 3 de 10 Itens".
                FBackgroundTaskDialog.lblSubTitle.Text = "Processando Item " & LBackgroundTaskState.QtdProcessados.ToString & " de " & LBackgroundTaskState.QtdTotal.ToString & " Itens"
            End If

            ' Libera atualização
            FBackgroundTaskDialog.ResumeLayout()
            FBackgroundTaskDialog.Invalidate()
        End Sub

        Private Sub ProgressingTaskCanceled(sender As Object, e As System.EventArgs)
            ' Mensagem de Cancelamento
            FBackgroundTaskDialog.SubTitle = "Cancelando Processo..."

            ' Cancela BackGround
            CancelTask()
        End Sub

        Private Sub RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)

            ' Muda para não executando
            Me.IsRunning = False

            ' Libera memória utilizada
            FBackgroundTaskDialog.Close()
            ' Um diálogo modal só é fechado aqui (liberado dentro do seu ShowDialog, no Mono este não
            ' volta); ShowCurrentProgress o libera depois.
            If Not FBackgroundTaskDialog.Modal Then FBackgroundTaskDialog.Dispose()
            FBackgroundWorker.Dispose()

        End Sub
    End Class
End Namespace
