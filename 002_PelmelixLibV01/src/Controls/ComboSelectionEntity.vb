' A selection control built on CustomSelectionEntity that wraps ComboEdit and passes its button,
' text, key, binding-field and validating events on to outside listeners. Editing the text resets
' ChosenRow, and GetDataRow looks up a row by the typed text, setting ChosenRow only on a match.
' GetList reads DataTable using the key column that GetDataRow stores, so GetDataRow must run
' first.
Imports Pelmelix.Lib.V01.DB

Namespace Controls
Public Class ComboSelectionEntity
    Inherits CustomSelectionEntity
    '-------------------------------------------------------------------------
    ' Events
    '-------------------------------------------------------------------------
    Public Event OnButtonClick(sender As Object)
    Public Event OnTextLeave(sender As Object)
    Public Event OnTextChange(sender As Object)
    Public Event OnTextKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
    Public Event OnBindingFieldChange(sender As Object)
    Public Event ComboEditValidating(sender As Object)

    Private FDataRow As DataRow
    Protected FKeyColumn As String

    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub ComboSelectionEntity_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        '--- ComboEdit
        ComboEdit.Top = 24
        ComboEdit.Left = 14

        '--- lblPesquisa
        lblPesquisa.Top = 47
        lblPesquisa.Left = ComboEdit.Left

        ' For Width 500 and pnlButtons.Width 40, the label gets 200 - 20 - 14 = 166 and the box
        ' 83.
        lblPesquisa.Width = (Me.Width / 5 * 2) - (pnlButtons.Width / 2) - 14
        ' The box takes half the label's new width.
        ComboEdit.Width = lblPesquisa.Width / 2
    End Sub
    Public Overridable Sub GetDataRow(ATable As String, AKeyField As String)
        Dim lDao As New DBDao(String.Empty)
        FKeyColumn = AKeyField

        ' Fetches rows whose key field equals the typed text. On no match, ChosenRow keeps its
        ' current value.
        lDao.Fill(ATable, "*", AKeyField, New Object() {ComboEdit.TextBox.Text})
        If Not lDao.IsEmpty Then
            ChosenRow = lDao.CurrentRow
        End If
    End Sub
    Public Overridable Function GetList() As IList(Of Integer)
        Return (From r In DataTable Select DBUtils.ColumnAsInteger(r, FKeyColumn)).ToList
    End Function
    Private Sub ComboEdit_OnBindingFieldChange(sender As Object) Handles ComboEdit.OnBindingFieldChange
        RaiseEvent OnBindingFieldChange(sender)
    End Sub
    Private Sub ComboEdit_OnButtonClick(sender As Object) Handles ComboEdit.OnButtonClick
        RaiseEvent OnButtonClick(sender)
    End Sub
    Private Sub ComboEdit_OnTextChange(sender As Object) Handles ComboEdit.OnTextChange
        RaiseEvent OnTextChange(sender)
        ' Listeners are told of the change before ChosenRow is cleared, so the handlers still see
        ' the old row.
        ChosenRow = Nothing
    End Sub
    Private Sub ComboEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ComboEdit.Validating
        RaiseEvent ComboEditValidating(sender)
    End Sub
    Private Sub ComboEdit_OnTextKeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboEdit.OnTextKeyPress
        RaiseEvent OnTextKeyPress(sender, e)
        '--- ComboEdit
        If Asc(e.KeyChar) = Keys.Enter Then
            ComboEdit.TextBox.Clear()
            ComboEdit.TextBox.Focus()
        End If
    End Sub
    Public Overrides Sub ClearControl()
        ComboEdit.TextBox.Clear()
        ComboEdit.TextBox.Focus()
    End Sub
End Class
End Namespace
