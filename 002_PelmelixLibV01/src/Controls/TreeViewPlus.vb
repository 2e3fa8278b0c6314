' Tree view that, while UsarTresEstados is on (the default), passes each user-made check change on
' a TreeNodePlus to its MudarEstado, which runs the three-state propagation.
Imports System.ComponentModel

Namespace Controls
    Public Class TreeViewPlus

        Private FUsarTresEstados As Boolean = True

        Public Sub New()
            InitializeComponent()
        End Sub

        <Category("Behavior"),
        Description("Flag indicando se a TreeView usará nós de três estados ou não"),
        DefaultValue(True),
        TypeConverter(GetType(Boolean)),
        Editor("System.Boolean", GetType(Boolean))>
        Public Property UsarTresEstados As Boolean
            Get
                Return FUsarTresEstados
            End Get
            Set(value As Boolean)
                FUsarTresEstados = value
            End Set
        End Property

        Protected Overrides Sub OnAfterCheck(e As System.Windows.Forms.TreeViewEventArgs)

            ' AfterCheck subscribers run first and see the node's Checked as the user left it,
            ' before MudarEstado rewrites it and its relatives.
            MyBase.OnAfterCheck(e)

            If UsarTresEstados Then
                ' Only the user's clicks and keys propagate. Checked changes made in code arrive
                ' as TreeViewAction.Unknown, so the propagation does not re-enter itself.
                Select Case e.Action
                    Case TreeViewAction.ByMouse, TreeViewAction.ByKeyboard
                        If TypeOf e.Node Is TreeNodePlus Then
                            DirectCast(e.Node, TreeNodePlus).MudarEstado()
                        End If
                End Select
            End If
        End Sub


    End Class
End Namespace
