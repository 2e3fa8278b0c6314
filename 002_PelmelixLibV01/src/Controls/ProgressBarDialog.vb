' A progress window showing a title, a subtitle and a completion percentage in labels, with a
' cancel button that asks for confirmation first. Callers learn of cancellation only through
' ProgressingTaskCanceled, which the Processando setter raises whenever it is given False. When
' Minimizable is set, clicking the window or any of its labels hides it, and hovering shows a
' tooltip saying so.
Namespace Controls
Public Class ProgressBarDialog

#Region " Declarations "

#Region " Private Members "

    Private FTitle As String = String.Empty
    Private FSubTitle As String = String.Empty
    Private FPerConclusao As String = 0
    Private FProcessando As Boolean = True

#End Region

#End Region

#Region " Properties "

#Region " Public Properties "

    ''' <summary>
    ''' Setting True raises nothing, and setting False raises the event again each time, even if it
    ''' was already False.
    ''' </summary>
    Property Processando() As Boolean
        Get
            Return FProcessando
        End Get
        Set(ByVal value As Boolean)
            FProcessando = value
            If FProcessando = False Then
                RaiseEvent ProgressingTaskCanceled(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Property Title() As String
        Get
            Return FTitle
        End Get
        Set(ByVal value As String)
            FTitle = value
            ' The label always gets the "Processando: " prefix, so an empty title still shows the
            ' prefix.
            Me.lblTitle.Text = "Processando: " & FTitle
        End Set
    End Property

    Property SubTitle() As String
        Get
            Return FSubTitle
        End Get
        Set(ByVal value As String)
            FSubTitle = value
            Me.lblSubTitle.Text = FSubTitle
        End Set
    End Property

    Property PerConclusao() As String
        Get
            Return FPerConclusao
        End Get
        Set(ByVal value As String)
            FPerConclusao = value
            ' An empty string clears the label, and "45" shows "45% concluído"; the text is not
            ' checked to be a number.
            If value <> "" Then
                Me.lblProgress.Text = value & "% concluído"
            Else
                Me.lblProgress.Text = ""
            End If

        End Set
    End Property


    Event ProgressingTaskCanceled As EventHandler
    Public Property Minimizable() As Boolean

#End Region


#End Region

#Region " Procedures & Functions "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Processando = True
        ' Assigns the field only, so no label text changes here, unlike the other constructor.
        FSubTitle = "Iniciando..."
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub New(ByVal ATitle As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Processando = True
        Me.Title = ATitle
        Me.SubTitle = "Iniciando..."
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim MsgRet As DialogResult = MessageBox.Show("Deseja cancelar o processamento?", "Cancelar Processo", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        ' Only Yes cancels, through the event; No sets True again, which raises nothing.
        If MsgRet = DialogResult.Yes Then
            Me.Processando = False
        Else
            Me.Processando = True
        End If
    End Sub

    Private Sub ProgressBarDialog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click, lblTitle.Click, lblSubTitle.Click, lblProgress.Click
        If Me.Minimizable = True Then
            Me.Hide()
        End If
    End Sub


    Private Sub ProgressBarDialog_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseHover, lblTitle.MouseHover, lblSubTitle.MouseHover, lblProgress.MouseHover
        If Me.Minimizable = True Then
            Me.ttpInfo.Show("Clique na janela para minimizar.", Me)
        End If
    End Sub

#End Region

End Class
End Namespace
