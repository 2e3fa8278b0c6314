Imports Pelmelix.Lib.V01.Devices.Printer

Namespace Devices.Printer
    Public Class FormPrinter

        Private FEscPrinter As EscPrinter = New EscPrinter
        ''' <summary>
        ''' The cursor counts characters and line feeds sent, whatever pitch or condensed mode is
        ''' active.
        ''' </summary>
        Private FXPos As Integer = 0
        Private FYPos As Integer = 0
        Private FBold As Boolean = False
        Private FItalic As Boolean = False
        Private FCondensed As Boolean = False
        Private FLineSpacing As LineSpacing = LineSpacing.SixPerInch
        Private FCPI As CPI = CPI.CPI_10

        Public ReadOnly Property XPos() As Integer
            Get
                Return Me.FXPos
            End Get
        End Property

        Public ReadOnly Property YPos() As Integer
            Get
                Return Me.FYPos
            End Get
        End Property

        Public Property Bold() As Boolean
            Get
                Return Me.FBold
            End Get
            Set(ByVal value As Boolean)
                Me.FBold = value
                If (value) Then
                    Me.FEscPrinter.Bold()
                Else
                    Me.FEscPrinter.CancelBold()
                End If
            End Set
        End Property

        Public Property Italic() As Boolean
            Get
                Return Me.FItalic
            End Get
            Set(ByVal value As Boolean)
                Me.FItalic = value
                If (value) Then
                    Me.FEscPrinter.Italic()
                Else
                    Me.FEscPrinter.CancelItalic()
                End If
            End Set
        End Property

        Public Property Condensed() As Boolean
            Get
                Return Me.FCondensed
            End Get
            Set(ByVal value As Boolean)
                Me.FCondensed = value
                If (value) Then
                    Me.FEscPrinter.Condensed()
                Else
                    Me.FEscPrinter.CancelCondensed()
                End If
            End Set
        End Property

        Public Property PortName() As String
            Get
                Return Me.FEscPrinter.PortName
            End Get
            Set(ByVal value As String)
                Me.FEscPrinter.PortName = value
            End Set
        End Property

        Public Property LineSpacing() As LineSpacing
            Get
                Return Me.FLineSpacing
            End Get
            Set(ByVal value As LineSpacing)
                Me.FLineSpacing = value
                Select Case value
                    Case LineSpacing.SixPerInch
                        Me.FEscPrinter.SelectLineSpace6PerInch()
                    Case LineSpacing.EightPerInch
                        Me.FEscPrinter.SelectLineSpace8PerInch()
                End Select
            End Set
        End Property

        Public Property CPI() As CPI
            Get
                Return Me.FCPI
            End Get
            Set(ByVal value As CPI)
                Me.FCPI = value
                Select Case value
                    Case CPI.CPI_10
                        Me.FEscPrinter.Set10CPI()
                    Case CPI.CPI_12
                        Me.FEscPrinter.Set12CPI()
                    Case CPI.CPI_15
                        Me.FEscPrinter.Set15CPI()
                End Select
            End Set
        End Property

        Public WriteOnly Property PageLength() As Byte
            Set(ByVal value As Byte)
                ' The page length is sent immediately and not stored, so there is nothing to read
                ' back.
                Me.FEscPrinter.SetPageLength(value)
            End Set
        End Property

        Public Sub BeginForm()
            Me.FEscPrinter.BeginPrint()
            Me.FEscPrinter.Initialize()
            Me.LineSpacing = LineSpacing.SixPerInch
            Me.CPI = CPI.CPI_10
            Me.Bold = False
            Me.Italic = False
            Me.Condensed = False
        End Sub

        Public Sub EndForm()
            Me.FEscPrinter.EndPrint()
        End Sub

        Public Sub WritePos(ByVal AYPos As Integer, ByVal AXPos As Integer, ByVal AText As String)
            Dim i As Integer = 0
            For i = 0 To AYPos - Me.YPos - 1
                Me.FEscPrinter.LineFeed()
                Me.FYPos += 1

                ' Each line feed is CR plus LF, so the column goes back to 0.
                Me.FXPos = 0
            Next

            Dim movedx As Integer = AXPos - Me.XPos
            ' Moves right only, by padding with spaces: going from column 4 to column 10 writes
            ' six spaces. A target to the left is ignored, and the text then prints at the current
            ' column.
            If (movedx > 0) Then
                Me.FEscPrinter.Write(" ".PadLeft(movedx))
                Me.FXPos = AXPos
            End If

            If (Not AText = "") Then
                Me.FEscPrinter.Write(AText)
                ' The cursor advances by the text length; the text is never clipped to any width.
                Me.FXPos += AText.Length

            End If
        End Sub

        Public Sub WritePos(ByVal AYPos As Integer, ByVal AXPos As Integer, ByVal AText As String, ByVal AWidth As Integer, ByVal AAlignment As Alignment)
            ' Padding only widens the text, so text longer than AWidth is passed on at full length
            ' whatever the alignment.
            Select Case AAlignment
                Case Alignment.Left
                    AText = AText.PadRight(AWidth)
                Case Alignment.Right
                    AText = AText.PadLeft(AWidth)
                Case Alignment.Center
                    Dim dif As Integer = (AWidth - AText.Length)
                    ' Right-pads to half the spare room plus the text, then left-pads to the full
                    ' width. CInt rounds halves to even, so "abc" in width 10 gives 3.5 + 3 = 6.5,
                    ' rounded to 6, leaving four spaces before and three after.
                    Dim meio As Integer = CInt(dif / 2 + AText.Length)
                    AText = AText.PadRight(meio)
                    AText = AText.PadLeft(AWidth)
            End Select
            Me.WritePos(AYPos, AXPos, AText)
        End Sub

        Public Sub FormFeed()
            Me.FEscPrinter.FormFeed()
            Me.FYPos = 0
            Me.FXPos = 0
        End Sub
    End Class
End Namespace
