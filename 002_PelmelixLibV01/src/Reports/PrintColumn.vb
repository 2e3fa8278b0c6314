Imports Pelmelix.Lib.V01.Formatter

Namespace Reports
''' <summary>
''' One report column: the source of its value, formatting, and the last measured cell text.
''' </summary>
Public Class PrintColumn
    Protected FHeaderText As String
    Protected FColumnWidth As Int32
    Protected FDataPropertyName As String
    Protected FStringFormat As StringFormat
    Protected FHeaderStringFormat As StringFormat
    Protected FPrintColumnType As PrintColumnType
    ''' <summary>
    ''' FText, FColumnValue and FSizeF are overwritten by each SetTextFromRow call and describe only
    ''' the most recent row; the remaining fields are configuration set by a constructor or a
    ''' property setter.
    ''' </summary>
    Protected FText As String
    Protected FColumnValue As Object
    Protected FSizeF As SizeF
    Protected FFont As Font
    Protected FBrush As Brush

    ''' <summary>
    ''' When FCalculator is set it supplies the cell value and FDataPropertyName is ignored; when
    ''' FFormatter is set it turns that value into the printed text in place of ToString.
    ''' </summary>
    Protected FCalculator As ICalculator
    Protected FFormatter As IFormatter
    ''' <summary>
    ''' FAllowTrucate is never assigned in a constructor, so it starts False and a cell's measured
    ''' height follows its wrapped text by default.
    ''' </summary>
    Protected FAllowTrucate As Boolean
    Protected FAutoSize As Boolean

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32)
        ' All public constructors chain to the private one with PrintColumnType.Normal and a black
        ' brush.
        Me.New(AHeaderText, AColumnWidth, "", Nothing, Nothing, PrintColumnType.Normal, Nothing, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, Nothing, PrintColumnType.Normal, Nothing, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AFont As Font)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, Nothing, PrintColumnType.Normal, Nothing, AFont, Brushes.Black)
    End Sub

    ''' <summary>
    ''' This overload and the IFormatter one below differ only in the type of the fourth argument,
    ''' so a caller passing a bare Nothing there matches both and must pass a typed value instead.
    ''' </summary>
    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AStringFormat As StringFormat)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, AStringFormat, PrintColumnType.Normal, Nothing, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AStringFormat As StringFormat, ByVal AFont As Font)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, AStringFormat, PrintColumnType.Normal, Nothing, AFont, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AFormatter As IFormatter)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, Nothing, PrintColumnType.Normal, AFormatter, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AFormatter As IFormatter, ByVal AFont As Font)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, Nothing, PrintColumnType.Normal, AFormatter, AFont, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AStringFormat As StringFormat, ByVal AFormatter As IFormatter)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, AStringFormat, PrintColumnType.Normal, AFormatter, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal AStringFormat As StringFormat, ByVal AFormatter As IFormatter, ByVal AFont As Font)
        Me.New(AHeaderText, AColumnWidth, ADataPropertyName, Nothing, AStringFormat, PrintColumnType.Normal, AFormatter, AFont, Brushes.Black)
    End Sub

    ''' <summary>
    ''' The calculator overloads pass an empty DataPropertyName, so the cell value comes only from
    ''' ACalculator.
    ''' </summary>
    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ACalculator As ICalculator, ByVal AFormatter As IFormatter)
        Me.New(AHeaderText, AColumnWidth, "", ACalculator, Nothing, PrintColumnType.Normal, AFormatter, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ACalculator As ICalculator)
        Me.New(AHeaderText, AColumnWidth, "", ACalculator, Nothing, PrintColumnType.Normal, Nothing, Nothing, Brushes.Black)
    End Sub

    Public Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ACalculator As ICalculator, ByVal AStringFormat As StringFormat, ByVal AFormatter As IFormatter)
        Me.New(AHeaderText, AColumnWidth, "", ACalculator, AStringFormat, PrintColumnType.Normal, AFormatter, Nothing, Brushes.Black)
    End Sub

    ''' <summary>
    ''' A missing StringFormat or Font is replaced with a default. The header format is always a
    ''' fresh default, whatever format is passed in.
    ''' </summary>
    Private Sub New(ByVal AHeaderText As String, ByVal AColumnWidth As Int32, ByVal ADataPropertyName As String, ByVal ACalculator As ICalculator, ByVal AStringFormat As StringFormat, _
                    ByVal APrintColumnType As PrintColumnType, ByVal AFormatter As IFormatter, ByVal AFont As Font, ByVal ABrush As Brush)

        FHeaderText = AHeaderText
        FColumnWidth = AColumnWidth
        FDataPropertyName = ADataPropertyName
        FStringFormat = AStringFormat
        ' Each DefaultStringFormat call returns a new instance, so the header and cell formats can
        ' be changed independently.
        If FStringFormat Is Nothing Then FStringFormat = DefaultStringFormat()
        FHeaderStringFormat = DefaultStringFormat()
        ' AutoSize starts True for every column.
        FAutoSize = True
        FPrintColumnType = APrintColumnType
        FCalculator = ACalculator
        FFormatter = AFormatter
        FFont = AFont
        ' Each column gets its own Font instance, Arial 8 in points.
        If FFont Is Nothing Then FFont = DefaultFont()
        ' ABrush is stored as given; every public constructor passes the shared Brushes.Black, so
        ' a different brush has to be set through the Brush property.
        FBrush = ABrush
    End Sub

    Private Function DefaultFont() As Font
        Return New Font("Arial", 8)
    End Function

    ''' <summary>
    ''' Near on both axes places text at the top-left of its layout area for left-to-right text.
    ''' </summary>
    Private Function DefaultStringFormat() As StringFormat
        Dim Result As New StringFormat()
        Result.Alignment = StringAlignment.Near
        Result.LineAlignment = StringAlignment.Near
        Return Result
    End Function

    Public Property HeaderText() As String
        Get
            Return FHeaderText
        End Get
        Set(ByVal value As String)
            FHeaderText = value
        End Set
    End Property

    ''' <summary>
    ''' SetTextFromRow uses this width as the wrapping width, so a change only affects measurements
    ''' taken after it.
    ''' </summary>
    Public Property ColumnWidth() As Int32
        Get
            Return FColumnWidth
        End Get
        Set(ByVal value As Int32)
            FColumnWidth = value
        End Set
    End Property

    Public Property DataPropertyName() As String
        Get
            Return FDataPropertyName
        End Get
        Set(ByVal value As String)
            FDataPropertyName = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the constructor, the setter applies no default, so whatever is stored here is the
    ''' format SetTextFromRow measures with.
    ''' </summary>
    Public Property StringFormat() As StringFormat
        Get
            Return FStringFormat
        End Get
        Set(ByVal value As StringFormat)
            FStringFormat = value
        End Set
    End Property

    Public Property HeaderStringFormat() As StringFormat
        Get
            Return FHeaderStringFormat
        End Get
        Set(ByVal value As StringFormat)
            FHeaderStringFormat = value
        End Set
    End Property

    Public Property PrintColumnType() As PrintColumnType
        Get
            Return FPrintColumnType
        End Get
        Set(ByVal value As PrintColumnType)
            FPrintColumnType = value
        End Set
    End Property

    ''' <summary>
    ''' This setting changes only the measured height; Text still holds the full formatted string.
    ''' </summary>
    Public Property AllowTrucate() As Boolean
        Get
            Return FAllowTrucate
        End Get
        Set(ByVal value As Boolean)
            FAllowTrucate = value
        End Set
    End Property

    Public Property AutoSize() As Boolean
        Get
            Return FAutoSize
        End Get
        Set(ByVal value As Boolean)
            FAutoSize = value
        End Set
    End Property

    ''' <summary>
    ''' Must run for each row before Text or SizeF are read, since both hold only the last row's
    ''' results.
    ''' </summary>
    Public Sub SetTextFromRow(ByVal ADataRow As DataRow, ByVal AGraphics As Graphics)

        ' A calculator takes precedence over DataPropertyName.
        If FCalculator Is Nothing Then
            ' With no property name the cell is empty rather than an error.
            If FDataPropertyName Is Nothing Or FDataPropertyName = "" Then
                FColumnValue = ""
            Else
                ' The DataRow indexer looks the name up in the row's table, so the name must match
                ' one of that table's columns; a null field comes back as DBNull.Value.
                FColumnValue = ADataRow(FDataPropertyName)
            End If
        Else
            ' The calculator receives the whole row, so it can derive the value from several
            ' fields at once.
            FColumnValue = FCalculator.Calculate(ADataRow)
        End If

        If FFormatter Is Nothing Then
            ' A DBNull field prints as an empty string.
            FText = FColumnValue.ToString
        Else
            ' The formatter receives the raw value, which can be DBNull.Value for a null field or
            ' an empty string when no property name is set, so it has to handle both.
            FText = FFormatter.Format(FColumnValue)
        End If
        ' Passing the column width as the layout width wraps the text, so the height grows with
        ' the number of lines.
        Me.FSizeF = AGraphics.MeasureString(FText, FFont, FColumnWidth, FStringFormat)
        ' Truncation pins the height to one line, so a long value cannot make the row taller.
        If AllowTrucate Then
            ' The field is written directly because SizeF is a structure: writing through the
            ' SizeF property would only change a returned copy. The width keeps its measured
            ' value, and the height becomes one line of this font for this Graphics.
            FSizeF.Height = FFont.GetHeight(AGraphics)
        End If

    End Sub

    ''' <summary>
    ''' Holds the formatted text of the last row passed to SetTextFromRow, or Nothing before the
    ''' first call.
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            Return FText
        End Get
    End Property

    ''' <summary>
    ''' Holds the size measured for the last row passed to SetTextFromRow, with the height cut to
    ''' one line when AllowTrucate is set.
    ''' </summary>
    Public ReadOnly Property SizeF() As SizeF
        Get
            Return FSizeF
        End Get
    End Property

    ''' <summary>
    ''' A new font is used from the next SetTextFromRow onward; sizes measured earlier still reflect
    ''' the old font.
    ''' </summary>
    Public Property Font() As Font
        Get
            Return FFont
        End Get
        Set(ByVal value As Font)
            FFont = value
        End Set
    End Property

    Public Property Brush() As Brush
        Get
            Return FBrush
        End Get
        Set(ByVal value As Brush)
            FBrush = value
        End Set
    End Property

    ''' <summary>
    ''' A formatter set here replaces the one from the constructor and applies from the next
    ''' SetTextFromRow; setting Nothing falls back to ToString.
    ''' </summary>
    Public Property Formatter As IFormatter
        Get
            Return FFormatter
        End Get
        Set(value As IFormatter)
            FFormatter = value
        End Set
    End Property

End Class
End Namespace
