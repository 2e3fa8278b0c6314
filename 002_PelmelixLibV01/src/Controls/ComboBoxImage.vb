' Draws a data-bound drop-down list in which each row shows a small image before its display text.
' The control's items must be DataRowView rows. For each row drawn, OnDrawItem reads the column
' named by ComparacaoMember and picks an image. DBNull and Nothing cells get their own image and
' text, other values are matched against the ImageValue pairs registered with Add, and an
' unmatched row falls back to DefaultImage. Image size, text offset and text brushes come from the
' properties, which are read again on every draw, so changes take effect at the next paint.
Imports System.Data
Imports Pelmelix.Lib.V01.DB

Namespace Controls
Public Class ComboBoxImage
    ''' <summary>
    ''' Searched in insertion order, and the first entry whose value equals the cell wins, so with
    ''' duplicate values only the earliest added entry is ever drawn.
    ''' </summary>
    Private FListImages As List(Of ImageValue) = New List(Of ImageValue)()
    ''' <summary>
    ''' Image width and height passed to DrawImage; every image is scaled into this box, 16 by 15
    ''' unless set.
    ''' </summary>
    Private FWidthImage As Single = 16
    Private FheightImage As Single = 15
    ''' <summary>
    ''' Gap between image and text: text starts at x = FWidthImage + FEspacamento, so 16 + 5 = 21 by
    ''' default. This x is not added to e.Bounds.Left.
    ''' </summary>
    Private FEspacamento As Single = 5
    Private FDefaultImage As Image
    Private FNothingImage As Image
    Private FDBNullImage As Image
    Private FCampo As String = ""
    Private FDBNullText As String = ""
    Private FNothingText As String = ""
    ''' <summary>
    ''' Brush for text in unselected rows, black unless set. The control only uses it and never
    ''' disposes it.
    ''' </summary>
    Private FBrushes As Brush = Brushes.Black
    ''' <summary>
    ''' Brush for text in rows drawn as Selected or HotLight, white unless set, so it stays readable
    ''' on the highlight painted by DrawBackground.
    ''' </summary>
    Private FBrushesSelecionada As Brush = Brushes.White

    <System.ComponentModel.Category("Data")> _
    <System.ComponentModel.Description("Item da data rowm que será comparada com o Valor da Lista de ImageValues")> _
    Public Property ComparacaoMember() As String
        Get
            Return FCampo
        End Get
        Set(value As String)
            FCampo = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Imagem Default para todos os outros valores")> _
    Public Property DefaultImage() As Image
        Get
            Return FDefaultImage
        End Get
        Set(value As Image)
            FDefaultImage = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Imagem especifica para um valor DBNull no banco de dados, caso não haja valor será a Default")> _
Public Property NothingImage() As Image
        Get
            Return FNothingImage
        End Get
        Set(value As Image)
            FNothingImage = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Texto para quando o valor de um item seja DBNull")> _
    Public Property NothingText() As String
        Get
            Return FNothingText
        End Get
        Set(value As String)
            FNothingText = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Imagem especifica para quando um value de ImageValue for Nothing, caso não haja valor será a Default")> _
    Public Property DBNullImage() As Image
        Get
            Return FDBNullImage
        End Get
        Set(value As Image)
            FDBNullImage = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Texto para quando o value de um ImageValue for Nothing")> _
    Public Property DBNulltext() As String
        Get
            Return FDBNullText
        End Get
        Set(value As String)
            FDBNullText = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Largura da imagems dentro da combo")> _
    Public Property WidthImage() As Single
        Get
            Return FWidthImage
        End Get
        Set(value As Single)
            FWidthImage = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
    <System.ComponentModel.Description("Altura da imagems dentro da combo")> _
    Public Property HeightImage() As Single
        Get
            Return FheightImage
        End Get
        Set(value As Single)
            FheightImage = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
<System.ComponentModel.Description("Espaçamento entre o texto e a imagem")> _
    Public Property EspacamentoImageTexto() As Single
        Get
            Return Me.FEspacamento
        End Get
        Set(value As Single)
            FEspacamento = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
    <System.ComponentModel.Description("Define a cor em que o texto na combobox terá")> _
        Public Property CorDaLetra() As Brush
        Get
            Return Me.FBrushes
        End Get
        Set(value As Brush)
            FBrushes = value
        End Set
    End Property

    <System.ComponentModel.Category("Design")> _
    <System.ComponentModel.Description("Define a cor em que o texto na combobox terá")> _
        Public Property CorDaLetraSelecionada() As Brush
        Get
            Return Me.FBrushesSelecionada
        End Get
        Set(value As Brush)
            FBrushesSelecionada = value
        End Set
    End Property
    ''' <summary>
    ''' OwnerDrawVariable routes every item, and with DropDownList also the closed box, through
    ''' OnDrawItem; without it none of the image drawing would run.
    ''' </summary>
    Sub New()
        MyBase.New()
        ' Este método é exigido pelo Windows Form Designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada a InitializeComponent().
        DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
        DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
    End Sub
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' At design time nothing is drawn and the DrawItem event is not raised, since the cast
        ' below needs bound DataRowView items.
        If Not Me.DesignMode Then
            MyBase.OnDrawItem(e)
            Dim lImagemEncontrada = False
            Dim AchouValorDBNull = False
            ' Index -1 is sent when there is no item to draw, such as the closed box with nothing
            ' selected; then not even the background is painted.
            If Not e.Index = -1 Then

                ' Each item must be a DataRowView, as when DataSource is a DataTable or DataView;
                ' any other item type makes this assignment fail at run time.
                Dim dRow As DataRowView = Me.Items(e.Index)
                ' Paints the normal or highlight background first so the image and text are drawn
                ' over it.
                e.DrawBackground()

                ' ComparacaoMember must name a column of the bound rows. A DBNull cell uses
                ' DBNullImage and DBNulltext. If DBNullImage is Nothing, the row gets DefaultImage
                ' and its own text.
                If dRow(Me.FCampo) Is DBNull.Value Then
                    If FDBNullImage Is Nothing Then
                        lImagemEncontrada = False
                    Else
                        lImagemEncontrada = True
                        e.Graphics.DrawImage(Me.DBNullImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                        ' The DBNull text always uses the normal brush, whatever the selection
                        ' state.
                        e.Graphics.DrawString(Me.DBNulltext, Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                    End If
                    ' Set even when no DBNull image exists, so the value list below is skipped for
                    ' null cells and only the default branch can draw them.
                    AchouValorDBNull = True
                End If
                ' Same handling for a cell that yields Nothing, using NothingImage and
                ' NothingText.
                If dRow(Me.FCampo) Is Nothing Then
                    If Me.FNothingImage Is Nothing Then
                        lImagemEncontrada = False
                    Else
                        lImagemEncontrada = True
                        e.Graphics.DrawImage(Me.FNothingImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                        e.Graphics.DrawString(Me.FNothingText, Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                    End If
                    AchouValorDBNull = True
                End If

                If Not AchouValorDBNull Then
                    For Each imgValue As ImageValue In Me.FListImages
                        ' Both sides are Object, so = is resolved at run time on the actual
                        ' values; for example, an ImageValue with value 3 matches a cell holding
                        ' the integer 3.
                        If imgValue.value = dRow(Me.FCampo) Then
                            ' A match counts as found even when its Image is Nothing; the row then
                            ' gets text only, not DefaultImage.
                            lImagemEncontrada = True
                            ' DrawItemState is a flags value, so any state with Selected, such as
                            ' Selected Or Focus, is matched as Selected and gets the selected brush.
                            Select Case If(e.State.HasFlag(DrawItemState.Selected), DrawItemState.Selected, e.State)
                                ' Only an exact Selected state (after the mapping above) or an
                                ' exact HotLight state uses the selected brush. Default, None,
                                ' Disabled and combined states without Selected use the normal
                                ' brush. Example: HotLight alone gives white text by default,
                                ' while HotLight Or Focus reaches Case Else and gives black.
                                Case DrawItemState.Default
                                    If imgValue.Image IsNot Nothing Then
                                        e.Graphics.DrawImage(imgValue.Image, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                                    End If
                                    e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                                Case DrawItemState.Selected
                                    If imgValue.Image IsNot Nothing Then
                                        e.Graphics.DrawImage(imgValue.Image, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                                    End If
                                    e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushesSelecionada, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                                Case DrawItemState.HotLight
                                    If imgValue.Image IsNot Nothing Then
                                        e.Graphics.DrawImage(imgValue.Image, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                                    End If
                                    e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushesSelecionada, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                                Case DrawItemState.None
                                    If imgValue.Image IsNot Nothing Then
                                        e.Graphics.DrawImage(imgValue.Image, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                                    End If
                                    e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                                Case DrawItemState.Disabled
                                    If imgValue.Image IsNot Nothing Then
                                        e.Graphics.DrawImage(imgValue.Image, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                                    End If
                                    e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                                Case Else
                                    If imgValue.Image IsNot Nothing Then
                                        e.Graphics.DrawImage(imgValue.Image, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                                    End If
                                    e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                            End Select

                            ' Stops at the first match, so later entries with the same value never
                            ' draw over it.
                            Exit For
                        End If
                    Next

                End If
                ' Reached for unmatched values and for DBNull or Nothing cells whose special image
                ' is not set. It draws DefaultImage when present and the DisplayMember text,
                ' choosing the brush by the same state rules as the matched branch.
                If Not lImagemEncontrada Then
                    Select Case If(e.State.HasFlag(DrawItemState.Selected), DrawItemState.Selected, e.State)
                        Case DrawItemState.Default
                            If Me.FDefaultImage IsNot Nothing Then
                                e.Graphics.DrawImage(FDefaultImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                            End If
                            e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                        Case DrawItemState.Selected
                            If Me.FDefaultImage IsNot Nothing Then
                                e.Graphics.DrawImage(FDefaultImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                            End If
                            e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushesSelecionada, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                        Case DrawItemState.HotLight
                            If Me.FDefaultImage IsNot Nothing Then
                                e.Graphics.DrawImage(FDefaultImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                            End If
                            e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushesSelecionada, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                        Case DrawItemState.None
                            If Me.FDefaultImage IsNot Nothing Then
                                e.Graphics.DrawImage(FDefaultImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                            End If
                            e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                        Case DrawItemState.Disabled
                            If Me.FDefaultImage IsNot Nothing Then
                                e.Graphics.DrawImage(FDefaultImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                            End If
                            e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                        Case Else
                            If Me.FDefaultImage IsNot Nothing Then
                                e.Graphics.DrawImage(FDefaultImage, e.Bounds.Left, e.Bounds.Top, FWidthImage, FheightImage)
                            End If
                            e.Graphics.DrawString(DBUtils.ColumnAsString(dRow.Row, DisplayMember), Font, Me.FBrushes, FWidthImage + EspacamentoImageTexto, e.Bounds.Top)
                    End Select

                End If
                dRow = Nothing
            End If


        End If
    End Sub
    ''' <summary>
    ''' Appends to the end, so for an equal value any entry added earlier still takes priority.
    ''' Nothing here repaints the control; rows show the change when they are next drawn.
    ''' </summary>
    Public Sub Add(AImageValue As ImageValue)
        Me.FListImages.Add(AImageValue)
    End Sub
    ''' <summary>
    ''' The index is the position in insertion order; later entries shift down by one, and an index
    ''' outside the list throws from List.RemoveAt.
    ''' </summary>
    Public Sub RemoveByIndex(AIndex As Integer)
        Me.FListImages.RemoveAt(AIndex)
    End Sub
End Class
''' <summary>
''' Pairs a value expected in the ComparacaoMember column with the image drawn for rows holding it.
''' Image may be Nothing, in which case a matching row shows its text only.
''' </summary>
Public Class ImageValue
    Public Image As Image
    Public value As Object

    Public Sub New(AImage As Image, AValue As Object)
        Me.Image = AImage
        Me.value = AValue
    End Sub
End Class
End Namespace
