' Tree node that keeps its own three-way check state in Estado beside the native Checked flag, and
' spreads a change through the tree. MudarEstado turns the previous state into the next one and
' calls AtualizaNosRelacionados. That copies the new state down through the TreeNodePlus
' descendants, then recomputes each TreeNodePlus ancestor from its children, and stops at the
' first ancestor whose state does not change. Propagation happens only inside a TreeViewPlus with
' CheckBoxes and UsarTresEstados on, wrapped in BeginUpdate and EndUpdate so the tree repaints
' once.
Imports System.ComponentModel

Namespace Controls
    Public Class TreeNodePlus
        Inherits TreeNode

        ''' <summary>
        ''' Starts Unchecked. Only the Estado setter writes it, and that setter keeps Checked in
        ''' step when the tree shows check boxes.
        ''' </summary>
        Private FEstado As CheckBoxState = CheckBoxState.Unchecked

        Public Sub New()

            MyBase.New()

            CommomConstructor()
        End Sub

        Public Sub New(text As String)

            MyBase.New(text)

            CommomConstructor()
        End Sub

        Public Sub New(text As String,
                       children As TreeNodePlus())

            MyBase.New(text, children)

            CommomConstructor()

        End Sub

        Public Sub New(text As String,
                       imageIndex As Integer,
                       selectedImageIndex As Integer)

            MyBase.New(text, imageIndex, selectedImageIndex)

            CommomConstructor()

        End Sub

        Public Sub New(text As String,
                       imageIndex As Integer,
                       selectedImageIndex As Integer,
                       children As TreeNodePlus())

            MyBase.New(text, imageIndex, selectedImageIndex, children)

            CommomConstructor()

        End Sub

        ''' <summary>
        ''' Shared tail of every constructor; it has no body.
        ''' </summary>
        Private Sub CommomConstructor()

        End Sub

        <Category("Behavior"),
        Description("O estado atual da CheckBox: Checked, Unchecked ou Indeterminate"),
        DefaultValue(CheckBoxState.Unchecked),
        TypeConverter(GetType(CheckBoxState)),
        Editor("PelmeLix.Controls.CheckBoxState", GetType(CheckBoxState))>
        Public Property Estado As CheckBoxState
            Get
                Return FEstado
            End Get
            Set(value As CheckBoxState)

                FEstado = value

                If TreeView IsNot Nothing AndAlso TreeView.CheckBoxes Then
                    ' Checked is True only for Checked; Indeterminate and Unchecked both clear the
                    ' native box. A node not yet in a tree keeps only Estado.
                    Checked = FEstado = CheckBoxState.Checked
                End If
            End Set
        End Property

        ''' <summary>
        ''' State the parent should take from all its children, this node included. With no parent,
        ''' or when this is the only child, the node's own Estado is the answer.
        ''' </summary>
        Private ReadOnly Property EstadosDosVizinhos As CheckBoxState
            Get
                If Parent Is Nothing OrElse Parent.Nodes.Count = 1 Then
                    Return Estado
                End If

                ' States are combined with Or. The scan stops once the combined value equals
                ' Indeterminate. A combined 0, as when no child is a TreeNodePlus, is reported as
                ' Unchecked.
                Dim LEstadosVizinhos As CheckBoxState = 0

                For Each TN As TreeNode In Parent.Nodes
                    Dim TNP As TreeNodePlus = TryCast(TN, TreeNodePlus)

                    If TNP IsNot Nothing Then
                        LEstadosVizinhos = LEstadosVizinhos Or TNP.Estado
                    End If

                    If LEstadosVizinhos = CheckBoxState.Indeterminate Then
                        Exit For
                    End If
                Next

                Return IIf(LEstadosVizinhos = 0, CheckBoxState.Unchecked, LEstadosVizinhos)
            End Get
        End Property

        Public Sub MudarEstado(AEstadoAnterior As CheckBoxState)

            ' Unchecked becomes Checked; Checked and Indeterminate both become Unchecked. A click
            ' on an indeterminate node therefore clears the node and its subtree.
            Select Case AEstadoAnterior
                Case CheckBoxState.Unchecked
                    Estado = CheckBoxState.Checked
                Case Else
                    Estado = CheckBoxState.Unchecked
            End Select

            AtualizaNosRelacionados()


        End Sub

        ''' <summary>
        ''' A click or key on the box does not change Estado, so it still holds the state from before
        ''' the click.
        ''' </summary>
        Public Sub MudarEstado()
            MudarEstado(Estado)
        End Sub

        Public Sub AtualizaNosRelacionados()

            Dim TVP As TreeViewPlus = TryCast(TreeView, TreeViewPlus)

            If TVP IsNot Nothing AndAlso TVP.CheckBoxes AndAlso TVP.UsarTresEstados Then
                TVP.BeginUpdate()

                ' An indeterminate node has no single state to push down, so only its ancestors
                ' are recomputed.
                If Estado <> CheckBoxState.Indeterminate Then
                    AtualizaNosFilhos()
                End If

                AtualizaNoPai(True)
                TVP.EndUpdate()
            End If
        End Sub

        Private Sub AtualizaNosFilhos()

            Dim TNP As TreeNodePlus

            For Each TN As TreeNode In Nodes
                If TypeOf TN Is TreeNodePlus Then
                    TNP = TN
                    TNP.Estado = Estado
                    TNP.Checked = Estado <> CheckBoxState.Unchecked

                    ' Recursion goes depth-first. A child that is not a TreeNodePlus is skipped
                    ' together with its whole subtree.
                    TNP.AtualizaNosFilhos()
                End If
            Next
        End Sub

        Private Sub AtualizaNoPai(AIsStartingPoint As Boolean)

            Dim TNPPai As TreeNodePlus = TryCast(Parent, TreeNodePlus)

            If TNPPai IsNot Nothing Then

                Dim LEstado As CheckBoxState = CheckBoxState.Unchecked

                ' Above the starting node, an Indeterminate child forces the parent to
                ' Indeterminate without scanning the siblings. The starting node always scans,
                ' since its own change may have made the children agree.
                If (Not AIsStartingPoint AndAlso Estado = CheckBoxState.Indeterminate) Then
                    LEstado = CheckBoxState.Indeterminate
                Else

                    LEstado = EstadosDosVizinhos

                End If

                ' When the parent's state is unchanged, its ancestors are already consistent, so
                ' the climb stops here.
                If TNPPai.Estado <> LEstado Then
                    TNPPai.Estado = LEstado
                    ' Because this runs after the Estado setter, an Indeterminate parent ends with
                    ' Checked True, whereas the setter alone would clear it.
                    TNPPai.Checked = LEstado <> CheckBoxState.Unchecked
                    TNPPai.AtualizaNoPai(False)
                End If

            End If
        End Sub


    End Class
End Namespace
