' Wraps a ComboBox and a Button into one composite control of fixed height. Its list binding and
' selection properties pass straight through to the inner ComboBox, and it re-raises that
' ComboBox's click and selection events. CarregarItens fills the list from a database table named
' by TableName, using DisplayMember and ValueMember as the columns, so all three must be set
' before it is called. The size and padding properties ignore assigned values and always reapply
' the shared limits, which keeps the layout constant.
Imports Pelmelix.Lib.V01.DB

Namespace Controls
Public Class ComboBoxButtom

#Region "Fields"

    ''' <summary>
    ''' Declared without a type, so these fields hold boxed values that the size and padding
    ''' properties unbox with CType. They are shared by every instance, giving a fixed height of 23
    ''' and a width from 50 to 8000.
    ''' </summary>
    Private Shared FMin = New System.Drawing.Size(50, 23)
    Private Shared FMax = New System.Drawing.Size(8000, 23)
    Private Shared FPad = New System.Windows.Forms.Padding(0, 1, 0, 1)

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised with the inner Button as sender, not this control.
    ''' </summary>
    Public Event OnButtonClick(sender As Object)
    ''' <summary>
    ''' Re-raised from the inner ComboBox, passing its sender and arguments through unchanged.
    ''' </summary>
    Public Event SelectedIndexChanged(sender As Object, e As EventArgs)

#End Region

#Region "Properties"

    <System.ComponentModel.Description("Retorna ou seta o valor da DataSource do ComboBox")> _
    Public Property DataSource As Object
        Get
            Return ComboBox.DataSource
        End Get
        Set(value As Object)
            ComboBox.DataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Only CarregarItens reads this, to name the table it selects from.
    ''' </summary>
    <System.ComponentModel.Description("Retorna ou seta a tabela do ComboBox")> _
    Public Property TableName As String

    <System.ComponentModel.Description("Retorna ou seta a propriedade para exibir do ComboBox")> _
    Public Property DisplayMember As String
        Get
            Return ComboBox.DisplayMember
        End Get
        Set(value As String)
            ComboBox.DisplayMember = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta a propriedade para usar como valor atual dos itens do ComboBox")> _
    Public Property ValueMember As String
        Get
            Return ComboBox.ValueMember
        End Get
        Set(value As String)
            ComboBox.ValueMember = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta o índice do ComboBox")> _
    Public Property SelectedIndex As Integer
        Get
            Return ComboBox.SelectedIndex
        End Get
        Set(value As Integer)
            ComboBox.SelectedIndex = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta o item selecionado do ComboBox")> _
    Public Property SelectedItem As Object
        Get
            Return ComboBox.SelectedItem
        End Get
        Set(value As Object)
            ComboBox.SelectedItem = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta o texto selecionado do ComboBox")> _
    Public Property SelectedText As String
        Get
            Return ComboBox.SelectedText
        End Get
        Set(value As String)
            ComboBox.SelectedText = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna ou seta o valor que está associado com a propriedade ValueMember do ComboBox")> _
    Public Property SelectedValue As Object
        Get
            Return ComboBox.SelectedValue
        End Get
        Set(value As Object)
            ComboBox.SelectedValue = value
        End Set
    End Property

    <System.ComponentModel.Description("Retorna a coleção de itens contidos no ComboBox")> _
    Public ReadOnly Property Items As ComboBox.ObjectCollection
        Get
            Return ComboBox.Items
        End Get
    End Property

    <System.ComponentModel.Description("Seta ou retorna o texto do ComboBox")> _
    Public Overrides Property Text As String
        Get
            Return ComboBox.Text
        End Get
        Set(value As String)
            ComboBox.Text = value
        End Set
    End Property

    <System.ComponentModel.Description("Habilita ou desabilita o botão de Inserção. Setá-lo ao verificar permissão de inserção")> _
    Public Property EnabledInsertButton As Boolean
        Get
            Return Button.Enabled
        End Get
        Set(value As Boolean)
            Button.Enabled = value
        End Set
    End Property

    Public Overrides Property MinimumSize As System.Drawing.Size
        Get
            Return CType(FMin, System.Drawing.Size)
        End Get
        Set(value As System.Drawing.Size)
            ' The assigned value is discarded and the base property is set to the shared minimum,
            ' so changes from the designer or a caller have no effect.
            MyBase.MinimumSize = CType(FMin, System.Drawing.Size)
        End Set
    End Property

    Public Overrides Property MaximumSize As System.Drawing.Size
        Get
            Return CType(FMax, System.Drawing.Size)
        End Get
        Set(value As System.Drawing.Size)
            MyBase.MaximumSize = CType(FMax, System.Drawing.Size)
        End Set
    End Property

    ''' <summary>
    ''' Declared Shadows rather than Overrides, so code that sets Padding through a base-class
    ''' reference reaches the base property directly and skips this fixed value.
    ''' </summary>
    Public Shadows Property Padding As System.Windows.Forms.Padding
        Get
            Return CType(FPad, System.Windows.Forms.Padding)
        End Get
        Set(value As System.Windows.Forms.Padding)
            MyBase.Padding = CType(FPad, System.Windows.Forms.Padding)
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Private Events"

    Private Sub Button_Click(sender As Object, e As EventArgs) Handles Button.Click
        RaiseEvent OnButtonClick(sender)
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

#End Region

#Region "Public Methods"

    Public Sub CarregarItens()
        Dim LSql As String = ""
        Dim LDBDao As New Pelmelix.Lib.V01.DB.DBDao("")

        ' DisplayMember and ValueMember are read back from the ComboBox, so leaving any of the
        ' three empty exits here and leaves the current DataSource untouched.
        If (TableName = "" Or DisplayMember = "" Or ValueMember = "") Then Exit Sub

        ' Carrega Itens da Tabela
        LDBDao.SelectCommand.Parameters.Clear()
        ' The two columns are passed as one string joined by a semicolon, so DisplayMember "Nome"
        ' with ValueMember "Id" gives "Nome;Id", and the rows are ordered by the display column.
        LSql = DBUtils.BuildSelectCommandText(TableName, DisplayMember & ";" & ValueMember) & " " & DBUtils.BuildOrderBy(DisplayMember)
        LDBDao.Fill(LSql)

        ' Inclui Dados em Branco
        Dim LRowNovoUnidade As DataRow = LDBDao.DataTable.NewRow
        With LRowNovoUnidade
            ' The blank row goes at index 0, so the list starts with an empty choice whose value
            ' is 0, letting a caller tell "nothing chosen" apart from a real row.
            .Item(ValueMember) = 0
            .Item(DisplayMember) = ""
        End With
        LDBDao.InsertAt(LRowNovoUnidade, 0)

        With ComboBox
            ' This replaces any DataSource set earlier through the DataSource property.
            .DataSource = LDBDao.DataTable
        End With
    End Sub

    ' Mantém botão com tamanho pequeno
    Private Sub Button_Resize(sender As Object, e As EventArgs) Handles Button.Resize
        ' The width follows the height, so the button stays square as the control resizes.
        Button.Width = Button.Height
    End Sub

#End Region


End Class
End Namespace
