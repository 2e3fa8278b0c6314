' Combo box whose entries are ComboBoxItem objects pairing display text with a value, so callers
' select and bind by value or text rather than by index. Each Popula overload clears the list, can
' add a blank entry whose value is Nothing, fills a DBDao and turns each row into an item. Every
' selection change goes through OnSelectedIndexChanged, which first raises the cancellable
' SelectedIndexChanging and puts the previous index back when a handler cancels. With
' UseImageOnList on, the list is owner-drawn with each item's image beside its text.
Imports System.ComponentModel
Imports Pelmelix.Lib.V01.DB

Namespace Controls
    ''' <summary>
    ''' Simple data binding targets SelectedItemValue, so a bound value selects the matching item.
    ''' </summary>
    <DefaultBindingProperty("SelectedItemValue")>
    Public Class ValueComboBox
        Inherits ComboBox

        Private FUseImage As Boolean = False
        ''' <summary>
        ''' Last accepted index. Cancelled changes return to it, and a notification for the same
        ''' index is ignored.
        ''' </summary>
        Private FOldIndex As Integer = -1
        ''' <summary>
        ''' True from the moment a cancelled change starts restoring FOldIndex until the
        ''' notification that restoration raises has been dropped.
        ''' </summary>
        Private FIndexChanging As Boolean = False


        Public Shadows Event SelectedIndexChanging(sender As Object, e As CancelEventArgs)

        Public Overrides Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(value As Integer)
                ' The base setter raises the change notification itself when the index differs.
                ' The explicit call also covers sets the base does not report; a repeat then meets
                ' SelectedIndex = FOldIndex and returns.
                MyBase.SelectedIndex = value
                OnSelectedIndexChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As System.EventArgs)
            ' The notification of a cancelled change putting the old index back is dropped first,
            ' so the flag cannot outlive it and swallow the next change.
            If FIndexChanging Then
                FIndexChanging = False
                Return
            End If

            ' Re-selecting the current item, or a second notification for the same change, raises
            ' neither Changing nor Changed.
            If SelectedIndex = FOldIndex Then
                Return
            End If

            Dim LCancelEventArgs As New CancelEventArgs

            RaiseEvent SelectedIndexChanging(Me, LCancelEventArgs)

            If LCancelEventArgs.Cancel Then
                ' For example, with index 1 accepted and the user choosing 3, a cancel sets the
                ' flag and assigns 1 back. The notification from that assignment clears the flag,
                ' and the extra one from the setter returns here at the equality check.
                FIndexChanging = True
                SelectedIndex = FOldIndex
            Else
                FOldIndex = SelectedIndex
                MyBase.OnSelectedIndexChanged(e)
            End If
        End Sub

        Public Sub AddItem(AText As String, AValue As Object, Optional AImage As Image = Nothing)
            ' The list shows the item's ToString, which is its Text.
            Items.Add(New ComboBoxItem(AText, AValue, AImage))
        End Sub


        ''' <summary>
        ''' Every item must be a ComboBoxItem, as AddItem and Popula make; any other object makes
        ''' DirectCast throw.
        ''' </summary>
        Default Public Property ItemValue(ByVal AIndex As Integer) As Object
            Get
                Return DirectCast(Items(AIndex), ComboBoxItem).Value
            End Get
            Set(ByVal value As Object)
                DirectCast(Items(AIndex), ComboBoxItem).Value = value
            End Set
        End Property

        <Bindable(True)>
        Public Property SelectedItemValue As Object
            Get
                ' With nothing selected the getter yields Nothing. The setter goes through
                ' SelectItemByValue, so an unmatched value leaves the selection as it was.
                If SelectedIndex > -1 Then
                    Return Me.ItemValue(SelectedIndex)
                End If

                Return Nothing
            End Get
            Set(value As Object)
                Call SelectItemByValue(value)
            End Set
        End Property


        <Bindable(True)>
        Public Property ItemText(ByVal AIndex As Integer) As String
            Get
                Return DirectCast(Items(AIndex), ComboBoxItem).Text
            End Get
            Set(ByVal value As String)
                DirectCast(Items(AIndex), ComboBoxItem).Text = value
            End Set
        End Property

        <Bindable(True)>
        Public Property SelectedItemText As String
            Get
                If SelectedIndex > -1 Then
                    Return Me.ItemText(SelectedIndex)
                End If

                Return Nothing
            End Get
            Set(value As String)
                ' With nothing selected, the new text is ignored.
                If SelectedIndex > -1 Then
                    Me.ItemText(SelectedIndex) = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The first match wins, and with no match the selection stays. Nothing selects the item
        ''' whose value is Nothing, such as the blank entry added by Popula.
        ''' Equals is type-sensitive, so an Integer 5 does not match a Long 5 read from the
        ''' database.
        ''' </summary>
        Public Sub SelectItemByValue(ByVal AValue As Object)
            For i As Integer = 0 To Items.Count - 1
                If Object.Equals(AValue, Me.ItemValue(i)) Then
                    SelectedIndex = i

                    Exit For
                End If
            Next
        End Sub

        Public Sub SelectItemByText(ByVal AText As String)
            For i As Integer = 0 To Items.Count - 1
                ' The match is case-sensitive and exact, the first match wins, and a Nothing AText
                ' throws.
                If AText.Equals(Me.ItemText(i)) Then
                    SelectedIndex = i
                    Exit For
                End If
            Next
        End Sub

        Public Sub Popula(ByVal ATableName As String,
                          ByVal ATextField As String,
                          ByVal AValueField As String,
                          Optional ByVal AOrderBy As String = "",
                          Optional ByVal AConnectionName As String = "",
                          Optional ByVal AAddRegistroVazio As Boolean = False)

            Items.Clear()

            If AAddRegistroVazio Then
                AddItem("", Nothing, Nothing)
            End If

            Dim LDao As New DBDao(AConnectionName)

            ' With no ordering given, rows come sorted by the text field. For example, fields
            ' "Nome" and "Id" fill with "Nome;Id" ordered by "Nome".
            If String.IsNullOrEmpty(AOrderBy) Then
                AOrderBy = ATextField
            End If

            LDao.Fill(ATableName,
                      String.Format("{0};{1}", ATextField.Trim, AValueField.Trim),
                      AOrderBy)

            LoadItemsFromDao(Function(r As DataRow) r(ATextField).ToString, AValueField, LDao)
        End Sub

        Public Sub Popula(AQueryPopula As DBQueryBuilder,
                          ATextField As String,
                          AValueField As String,
                          Optional AConnectionName As String = "",
                          Optional AAddRegistroVazio As Boolean = False)

            Items.Clear()

            If AAddRegistroVazio Then
                AddItem("", Nothing, Nothing)
            End If

            Dim LDao As New DBDao(AConnectionName)

            ' The caller builds the whole query; the text still comes from the ATextField column
            ' of each row.
            LDao.Fill(AQueryPopula)

            LoadItemsFromDao(Function(r As DataRow) r(ATextField).ToString, AValueField, LDao)
        End Sub

        Public Sub Popula(AQueryPopula As DBQueryBuilder,
                          AValueField As String,
                          ATextExpr As System.Func(Of DataRow, String),
                          Optional AConnectionName As String = "",
                          Optional AAddRegistroVazio As Boolean = False)

            Items.Clear()

            If AAddRegistroVazio Then
                AddItem("", Nothing, Nothing)
            End If

            Dim LDao As New DBDao(AConnectionName)

            LDao.Fill(AQueryPopula)

            ' Text comes from the delegate for each row, so it can combine several columns.
            LoadItemsFromDao(ATextExpr, AValueField, LDao)
        End Sub

        Public Property UseImageOnList As Boolean
            Get
                Return FUseImage
            End Get
            Set(value As Boolean)
                FUseImage = value

                ' Turning the option off leaves DrawMode as it is.
                If value Then
                    DrawMode = DrawMode.OwnerDrawFixed
                End If
            End Set
        End Property

        <Category("Design"),
        Description("Largura da imagems dentro da combo")>
        Public Property WidthImage As Single = 16

        <Category("Design"),
        Description("Altura da imagems dentro da combo")>
        Public Property HeightImage As Single = 16

        <Category("Design"),
        Description("Espaçamento entre o texto e a imagem")>
        Public Property EspacamentoImageTexto As Single = 5

        <Category("Design"),
        Description("Define a cor em que o texto na combobox terá")>
        Public Property CorDaLetra As Brush = Brushes.Black


        <Category("Design"),
        Description("Define a cor em que o texto na combobox terá")>
        Public Property CorDaLetraSelecionada As Brush = Brushes.White

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            If DesignMode Then
                Return
            End If

            MyBase.OnDrawItem(e)

            If Not FUseImage Then Return
            ' A negative index comes with no item to draw.
            If e.Index < 0 Then Return

            ' Item is late-bound, so every item needs Text and Image members, as ComboBoxItem has.
            Dim Item = Me.Items(e.Index)

            'Draw item background.
            e.DrawBackground()

            Dim TextoColor As Brush = Me.CorDaLetra

            ' Any state with Selected, such as Selected Or Focus, gets the selected colour.
            Select Case If(e.State.HasFlag(DrawItemState.Selected), DrawItemState.Selected, e.State)
                Case DrawItemState.Selected
                    TextoColor = Me.CorDaLetraSelecionada
                ' HotLight alone also gets the selected colour.
                Case DrawItemState.HotLight
                    TextoColor = Me.CorDaLetraSelecionada
            End Select

            e.Graphics.DrawString(Item.Text,
                                  Me.Font,
                                  TextoColor,
                                  WidthImage + EspacamentoImageTexto, e.Bounds.Top)

            ' Text is drawn before this check, so an item without an image keeps the same indent
            ' and still shows its text.
            If Item.Image Is Nothing Then Return

            e.Graphics.DrawImage(
                 Item.Image,
                 e.Bounds.Left,
                 e.Bounds.Top,
                 WidthImage,
                 HeightImage)

            Item = Nothing

        End Sub

        Private Sub LoadItemsFromDao(ATextExpr As System.Func(Of DataRow, String),
                                     AValueField As String,
                                     LDao As DBDao)

            For Each R As DataRow In LDao.DataTable.Rows
                ' With no delegate, the item's text is Nothing. The value is the raw cell, which
                ' is DBNull.Value for a null cell, and its .NET type decides what
                ' SelectItemByValue matches.
                AddItem(If(ATextExpr Is Nothing, Nothing, ATextExpr(R)),
                        R(AValueField),
                        Nothing)
            Next
        End Sub

        Public Sub New()

        End Sub


    End Class


End Namespace
