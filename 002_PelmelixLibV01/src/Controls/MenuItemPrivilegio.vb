' A menu item for a tool strip that stores extra settings, which can be edited under the
' designer's Data category. These are a privilege ID, a display name, a group number, a group that
' the item creates, and a position. The designer descriptions say these values feed a list of
' privileges. This class only stores the values. It does not build that list, check the numbers,
' or sort anything.
Imports System.Windows.Forms

Namespace Controls
Public Class MenuItemPrivilegio
    Inherits ToolStripMenuItem

#Region "Atributos"
    ''' <summary>
    ''' Until the properties are set, the integer fields stay at 0 and the name stays Nothing.
    ''' </summary>
    Private FPrivilegio As Integer
    Private FNomeExibicao As String
    Private FGrupo As Integer
    Private FDefineGrupo As Integer
    Private FOrdem As Integer
#End Region
#Region "Propriedades"
    <System.ComponentModel.Category("Data")> _
<System.ComponentModel.Description("O ID do Privilégio referente ao Item do Menu")> _
    Public Property Privilegio() As Integer
        Get
            Return FPrivilegio
        End Get
        Set(ByVal value As Integer)
            FPrivilegio = value
        End Set
    End Property
    ''' <summary>
    ''' This starts as Nothing. Nothing in this class falls back to Text when it is empty.
    ''' </summary>
    <System.ComponentModel.Category("Data")> _
<System.ComponentModel.Description("O Nome de Exibição do item na lista de privilégios, caso o texto definido na propriedade Text do Item não seja adequada para a exibição na lista.")> _
    Public Property NomeExibicao() As String
        Get
            Return FNomeExibicao
        End Get
        Set(ByVal value As String)
            FNomeExibicao = value
        End Set
    End Property
    <System.ComponentModel.Category("Data")> _
<System.ComponentModel.Description("O Grupo de Privilégios a qual este item pertence")> _
    Public Property Grupo() As Integer
        Get
            Return FGrupo
        End Get
        Set(ByVal value As Integer)
            FGrupo = value
        End Set
    End Property
    ''' <summary>
    ''' The description says 0 means the item creates no group. The class does not check this, and 0
    ''' is also the starting value.
    ''' </summary>
    <System.ComponentModel.Category("Data")> _
<System.ComponentModel.Description("Grupo de privilégios definido por este item de menu (deixar em 0 caso este item não crie nenhum grupo)")> _
    Public Property DefineGrupo() As Integer
        Get
            Return FDefineGrupo
        End Get
        Set(ByVal value As Integer)
            FDefineGrupo = value
        End Set
    End Property

    ''' <summary>
    ''' This only stores the position. Any ordering by this number must happen where the list is
    ''' built.
    ''' </summary>
    <System.ComponentModel.Category("Data")> _
<System.ComponentModel.Description("A ordem em que o item aparecerá na lista de privilégios.")> _
    Public Property Ordem() As Integer
        Get
            Return FOrdem
        End Get
        Set(ByVal value As Integer)
            FOrdem = value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
