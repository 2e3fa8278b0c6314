' A user control that wraps a combo box (cmbResult) and an add button (btnAdd), queries a table as
' the user types, and draws each result row as several columns. KeyDown decides whether a key
' press should trigger a search, and KeyUp then calls LoadData. LoadData builds a SELECT from
' ValueMember, DisplayMembers, TableName and the typed text, binds the rows, then puts the typed
' text and caret back. Changes to DisplayMembers rebuild the column list, and the first display
' member is both the search and the sort field, so one must exist before any load. Events of the
' inner controls are raised again with the inner control as sender.
Imports System.ComponentModel
Imports System.Windows.Forms.ComboBox
Imports System.Threading
Imports Pelmelix.Lib.V01.DB

Namespace Controls
Public Class AutoCompleteComboBox


    Private Delegate Function OnLoadSuggestions() As Object
    Public Event AddButtonClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event KeyDown(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Minimum number of typed characters before a search runs.
    ''' </summary>
    Private FNumberOfKeys As Integer
    Private FTableName As String
    Private FValueMember As String
    Private FShouldLoadData As Boolean
    ''' <summary>
    ''' Text being searched. The Text setter and KeyUp set it, Clear empties it, and it starts as
    ''' Nothing.
    ''' </summary>
    Private FCurrentText As String
    ''' <summary>
    ''' Comma-prefixed field list, so it can follow FValueMember directly in the SELECT clause.
    ''' </summary>
    Private FColumns As String
    Private FLoaded As Boolean
    ''' <summary>
    ''' One brush and one pen are shared by every DrawItem call.
    ''' </summary>
    Private FSolidBrush As New SolidBrush(Color.Black)
    Private FPen As New Pen(Color.Black)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cmbResult.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
        cmbResult.ForeColor = Color.Black
        _DisplayMembers = New BindingList(Of DisplayMember)
        ' Builds FColumns whenever a display member is added or removed.
        AddHandler DisplayMembers.ListChanged, AddressOf DisplayMembers_ListChanged

    End Sub

    Public Property Font() As Font
        Get
            Return cmbResult.Font
        End Get
        Set(ByVal value As Font)
            cmbResult.Font = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The setter also records the text, so the next parameterless LoadData searches for it.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return cmbResult.Text
        End Get
        Set(ByVal value As String)
            FCurrentText = value
            cmbResult.Text = value
        End Set
    End Property

    Public Property SelectedIndex As Integer
        Get
            ' With no items, -1 is returned without reading the inner selection.
            If cmbResult.Items.Count > 0 Then
                Return cmbResult.SelectedIndex
            Else
                Return -1
            End If
        End Get
        Set(ByVal value As Integer)
            cmbResult.SelectedIndex = value
        End Set
    End Property

    Public Property SelectedValue As Object
        Get
            If cmbResult.Items.Count > 0 AndAlso cmbResult.SelectedIndex > -1 Then
                Return cmbResult.SelectedValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            ' Nothing is ignored here; use Clear or SelectedIndex = -1 to drop the selection.
            If Not value Is Nothing Then
                cmbResult.SelectedValue = value
            End If
        End Set
    End Property

    Public Property SelectedItem As Object
        Get
            If cmbResult.Items.Count > 0 AndAlso cmbResult.SelectedIndex > -1 Then
                Return cmbResult.SelectedItem
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            If Not value Is Nothing Then
                cmbResult.SelectedItem = value
            End If
        End Set
    End Property

    Public ReadOnly Property DisplayMembers As BindingList(Of DisplayMember)

    Public Property ValueMember As String
        Get
            Return cmbResult.ValueMember
        End Get
        Set(ByVal value As String)
            ' Empty input is ignored, so the previous value member stays.
            If Not String.IsNullOrEmpty(value) Then
                FValueMember = value
                cmbResult.ValueMember = value
            End If
        End Set
    End Property

    <Description("Define apartir de quantas letras ele fara a pesquisa no banco.")> _
    Public Property NumberOfKeys As Integer
        Get
            Return FNumberOfKeys
        End Get
        Set(ByVal value As Integer)
            FNumberOfKeys = value
            Me.Refresh()
        End Set
    End Property

    <Description("Define o tamanho máximo do combobox")> _
    Public Property MaxLength As Integer
        Get
            Return cmbResult.MaxLength
        End Get
        Set(ByVal value As Integer)
            cmbResult.MaxLength = value
            Me.Refresh()
        End Set
    End Property

    <Description("Define se o botão de adição será visível ou não")> _
    Public Property ShowAddButton As Boolean
        Get
            Return btnAdd.Visible
        End Get
        Set(ByVal value As Boolean)
            btnAdd.Visible = value
            Me.Refresh()
        End Set
    End Property

    <Description("Define o nome da tabela em que será realizada a pesquisa")> _
    Public Property TableName As String
        Get
            Return FTableName
        End Get
        Set(ByVal value As String)
            ' Empty input is ignored, keeping the previous table.
            If String.IsNullOrEmpty(value) Then
                Exit Property
            End If
            FTableName = value
        End Set
    End Property

    Public Property DropDownStyle As ComboBoxStyle
        Get
            Return cmbResult.DropDownStyle
        End Get
        Set(ByVal value As ComboBoxStyle)
            cmbResult.DropDownStyle = value
        End Set
    End Property

    Public Property DropDownWidth As Integer
        Get
            Return cmbResult.DropDownWidth
        End Get
        Set(ByVal value As Integer)
            cmbResult.DropDownWidth = value
        End Set
    End Property

    Public Property DropDownHeight As Integer
        Get
            Return cmbResult.DropDownHeight
        End Get
        Set(ByVal value As Integer)
            cmbResult.DropDownHeight = value
        End Set
    End Property

    Public ReadOnly Property DataSource() As Object
        Get
            Return cmbResult.DataSource
        End Get
    End Property

    ''' <summary>
    ''' For example, fields Name and City give ", Name, City".
    ''' </summary>
    Private Sub DisplayMembers_ListChanged()
        FColumns = String.Empty
        For Each DisplayMember As DisplayMember In DisplayMembers
            FColumns &= ", " & DisplayMember.Field
        Next
    End Sub

    ''' <summary>
    ''' Returns False when the text is shorter than NumberOfKeys, when part of the text is
    ''' highlighted, or on any exception. That includes FCurrentText still being Nothing with an
    ''' empty box, and DisplayMembers being empty.
    ''' </summary>
    Public Function LoadData() As Boolean
        Try
            Thread.Sleep(20)
            If String.IsNullOrEmpty(FCurrentText) AndAlso Not String.IsNullOrEmpty(cmbResult.Text) Then
                FCurrentText = cmbResult.Text
            End If
            If FCurrentText.Length < FNumberOfKeys Then
                Return False
            End If
            If cmbResult.SelectedText.Length > 0 Then
                Return False
            End If
            Dim Field As String = DisplayMembers(0).Field
            ' Prefix search with single quotes doubled. For example, ValueMember Id, fields Name
            ' and City, table Clients and text "O'B" give SELECT Id , Name, City FROM Clients
            ' WHERE Name LIKE 'O''B%' ORDER BY Name.
            LoadData(String.Format("SELECT {0} {1} FROM {2} WHERE {3} LIKE '{4}%' ORDER BY {5}", FValueMember, FColumns, FTableName, Field, FCurrentText.Replace("'", "''"), Field))
            Cursor.Current = Cursors.Default
            ' True only when the query returned rows.
            Return cmbResult.Items.Count > 0
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Sub LoadData(ByVal ANid As Integer)
        ' Fetches the single row whose value member equals ANid, ordered by the first display
        ' field.
        LoadData(String.Format("SELECT {0} {1} FROM {2} WHERE {3} = {4} ORDER BY {5}", FValueMember, FColumns, FTableName, FValueMember, ANid, DisplayMembers(0).Field))
    End Sub

    ''' <summary>
    ''' Runs the command through DBDao and binds a copy of its table. The first row is selected, or
    ''' -1 when there are none. Exceptions reach the caller, but EndUpdate still runs.
    ''' </summary>
    Public Sub LoadData(ByVal ACommand As String)
        Try
            cmbResult.BeginUpdate()
            Dim LDBDao As New DBDao("")
            LDBDao.Fill(ACommand)
            ' The display member is set before the data source, so binding uses the first field.
            cmbResult.DisplayMember = DisplayMembers(0).Field
            cmbResult.DataSource = LDBDao.DataTable.Copy
            cmbResult.SelectedIndex = IIf(cmbResult.Items.Count > 0, 0, -1)
        Finally
            cmbResult.EndUpdate()
        End Try
    End Sub


    ''' <summary>
    ''' The text is always emptied. The data source is only unbound when both ValueMember and
    ''' TableName are set and items exist.
    ''' </summary>
    Public Shadows Sub Clear()
        Try
            cmbResult.BeginUpdate()
            cmbResult.Text = String.Empty
            FCurrentText = String.Empty
            If String.IsNullOrEmpty(FValueMember) OrElse String.IsNullOrEmpty(FTableName) Then
                Exit Sub
            End If
            cmbResult.SelectedIndex = -1
            If cmbResult.Items.Count < 1 Then
                Exit Sub
            End If
            cmbResult.DataSource = Nothing
        Finally
            cmbResult.EndUpdate()
        End Try
    End Sub

   

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        RaiseEvent AddButtonClick(btnAdd, e)
    End Sub

    Private Sub cmbResult_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbResult.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(cmbResult, e)
    End Sub

    Private Sub cmbResult_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbResult.SelectedValueChanged
        RaiseEvent SelectedValueChanged(cmbResult, e)
    End Sub

    Private Sub cmbResult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbResult.KeyDown
        ' Reset on every key, so only a qualifying key press enables the search in KeyUp.
        FShouldLoadData = False
        ' Removes the modifier bits to leave the key code as a character. For example, Keys.A (65)
        ' becomes "A".
        Dim ch As Char = ChrW(e.KeyData And Not Keys.Modifiers)
        If Not e.Alt AndAlso Not e.Shift AndAlso Not e.Control AndAlso Char.IsLetterOrDigit(ch) Then
            ' The +1 is needed because KeyDown fires before the character reaches the text. With
            ' NumberOfKeys 3 and text "ab", 2 + 1 >= 3, so KeyUp searches.
            FShouldLoadData = (cmbResult.Text.Length + 1 >= FNumberOfKeys)
        End If
    End Sub

    Private Sub cmbResult_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbResult.KeyUp
        If Not FShouldLoadData Then
            Exit Sub
        End If
        ' Text and caret are saved before LoadData, because rebinding and selecting row 0 replace
        ' the text.
        FCurrentText = cmbResult.Text
        Dim selPoint As Integer = cmbResult.SelectionStart
        LoadData()
        If cmbResult.Items.Count > 0 Then
            ' The list opens only when there are results. Otherwise focus returns to the box for
            ' further typing.
            cmbResult.DroppedDown = True
        Else
            cmbResult.Focus()
        End If
        cmbResult.Text = FCurrentText
        ' Puts the caret back with no selection, so the next keystroke appends instead of
        ' replacing highlighted text.
        cmbResult.Select(selPoint, 0)
    End Sub

    Private Sub cmbResult_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbResult.DrawItem
        Try
            Dim row As DataRowView
            Dim rec As Rectangle
            Dim vLeft As Integer
            Dim vText As String
            
            e.DrawBackground()
            ' Only the background is drawn for the edit area (-1) or an empty list.
            If e.Index = -1 Then
                Exit Sub
            End If
            If Not cmbResult.Items.Count > 0 Then
                Exit Sub
            End If
            row = DirectCast(cmbResult.Items(e.Index), DataRowView)
            vLeft = 0
            For Each UDisplayMember As DisplayMember In DisplayMembers
                ' Shows "Header:value" when a header is set, otherwise just the value.
                vText = IIf(String.IsNullOrEmpty(UDisplayMember.DisplayHeader), "", UDisplayMember.DisplayHeader & ":") & row.Row(UDisplayMember.Field).ToString
                rec = e.Bounds
                ' The default -1 means full width, and that width is written back into the display
                ' member.
                If UDisplayMember.PercentSize = -1 Then
                    UDisplayMember.PercentSize = 100
                End If

                rec.X = vLeft + 1
                ' For example, bounds width 200 and PercentSize 40 give a width of 80, and the
                ' next column starts at x 81.
                rec.Width = rec.Width * (UDisplayMember.PercentSize * 0.01)
                vLeft += rec.Width
                e.Graphics.DrawString(vText, e.Font, FSolidBrush, rec)
                If vLeft > 0 Then
                    ' Draws a vertical separator at each column's right edge, starting at y 0.
                    e.Graphics.DrawLine(FPen, rec.Right, 0, rec.Right, rec.Bottom)
                End If
            Next
            e.DrawFocusRectangle()
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' One column of the drop-down: a source field, its share of the item width in percent, and an
''' optional header prefix.
''' </summary>
Public Class DisplayMember
    Public Property Field As String = String.Empty
    Public Property PercentSize As Integer = -1
    Public Property DisplayHeader As String = String.Empty
End Class

End Namespace
