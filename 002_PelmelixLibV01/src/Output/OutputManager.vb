' Walks a DataTable row by row and turns it into a grouped report by raising events: a header when
' a break level opens, one event per row, and footers when a level's key fields change. Output
' advances a row cursor and returns early when a handler asks for a page end or a level with
' PageBreak closes. The cursor is then left on the unwritten row, so a later Output call resumes
' there. NewPage clears every level's printed flag so the next Output repeats the open headers.
Namespace Output
Public Class OutputManager

    Public Event OnTestEndOfPage(ByVal Args As TestEndOfPageEventArgs)
    Public Event OnHeaderOutput(ByVal Args As HeaderOutputEventArgs)
    Public Event OnRowOutput(ByVal Args As RowOutputEventArgs)
    Public Event OnFooterOutput(ByVal Args As FooterOutputEventArgs)


#Region "Variables and Constants"

#End Region 'Variables and Constants

#Region "Events, Proberties, Functions,..."

    ''' <summary>
    ''' Set by OnTestEndOfPage handlers or by a PageBreak footer; makes Output return before the
    ''' current row is written.
    ''' </summary>
    Private FEndOfPage As Boolean = False
    ''' <summary>
    ''' Index of the outermost level that closes after the current row; equals BreakLevels.Count
    ''' when none does.
    ''' </summary>
    Private FNextBreak As Integer = -1
    ''' <summary>
    ''' Row cursor into DataTable, kept between Output calls so printing resumes where a page ended.
    ''' </summary>
    Private FRowNo As Long


#End Region 'Events, Proberties, Functions,...

#Region "interface"

    Public ReadOnly Property CurrentRow() As DataRow
        Get
            If DataTable.Rows.Count = 0 Then
                Return Nothing
            Else
                Return DataTable.Rows(FRowNo)
            End If
        End Get
    End Property

    Public ReadOnly Property EndOfDataTable() As Boolean
        Get
            ' True once every row has been written, which tells a caller that Output returned for
            ' end of data rather than end of page.
            Return FRowNo >= DataTable.Rows.Count
        End Get
    End Property


#End Region 'interface

#Region "Public Section"



    Public Sub New()
    End Sub

    Public Sub Output()

        FEndOfPage = False
        While FRowNo < DataTable.Rows.Count
            DoTestNextBreak()

            DoTestEndOfPage()
            ' Returning here leaves FRowNo unchanged, so the same row is tested again and written
            ' on the next call.
            If FEndOfPage Then Exit Sub

            DoAccumulate()
            DoHeaderOutPut()

            DoRowOutput()

            ' Advanced before footers, so DoFooterOutPut reads the just-written row as FRowNo - 1.
            FRowNo += 1

            DoFooterOutPut()

        End While

    End Sub

    ''' <summary>
    ''' Marks every level as not yet printed so the next Output raises all open headers again; break
    ''' counts and totals are kept.
    ''' </summary>
    Public Sub NewPage()
        Dim BreakLevel As Output.BreakLevel
        Dim BreakLevelNo As Integer

        For BreakLevelNo = 0 To Me.BreakLevels.Count - 1
            BreakLevel = Me.BreakLevels(BreakLevelNo)
            BreakLevel.OutPut = False
        Next

    End Sub

    Public Sub Initialize()
        ' Only the cursor is reset; OutPut flags, BreakCount and totals keep their state.
        FRowNo = 0
    End Sub

    ''' <summary>
    ''' A row past the end counts as a break, so the last row closes every level. Otherwise each
    ''' field of the level is compared with the previous row, so ARowNo must be at least 1.
    ''' </summary>
    Private Function HasBreak(ByVal ABreakLevel As BreakLevel, ByVal ARowNo As Long) As Boolean
        Dim NewValue As Object
        Dim OldValue As Object

        If ARowNo >= DataTable.Rows.Count Then
            Return True
        End If

        For Each FieldName As String In ABreakLevel.Fields
            NewValue = DataTable.Rows(ARowNo)(FieldName)
            OldValue = DataTable.Rows(ARowNo - 1)(FieldName)
            If Not NewValue.Equals(OldValue) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub DoTestNextBreak()
        Dim BreakLevelNo As Integer

        ' Starts at Count, meaning no break, and takes the first level, outermost first, that
        ' differs between the next row and this one. Example: with three levels and only the
        ' level-1 field changing, the result is 1; on the last row it is 0.
        FNextBreak = Me.BreakLevels.Count


        For BreakLevelNo = 0 To Me.BreakLevels.Count - 1

            If HasBreak(Me.BreakLevels(BreakLevelNo), FRowNo + 1) Then
                FNextBreak = BreakLevelNo
                Exit For
            End If

        Next

    End Sub

    Private Sub DoTestEndOfPage()
        Dim BreakLevel As Output.BreakLevel
        Dim Args As TestEndOfPageEventArgs
        Dim BreakLevelNo As Integer

        ' Asks only about the outermost level whose header is still pending, since that header and
        ' every inner one will follow.
        For BreakLevelNo = 0 To Me.BreakLevels.Count - 1
            BreakLevel = Me.BreakLevels(BreakLevelNo)
            If Not BreakLevel.OutPut Then

                Args = New TestEndOfPageEventArgs()
                Args.Level = BreakLevelNo
                Args.LevelsLeft = Me.BreakLevels.Count - BreakLevelNo + 1
                Args.EndOfPage = False
                ' Number of levels that close after this row; e.g. three levels with FNextBreak 1
                ' gives 2.
                Args.BreaksAfter = Me.BreakLevels.Count - FNextBreak
                Args.Row = DataTable.Rows(FRowNo)

                RaiseEvent OnTestEndOfPage(Args)
                FEndOfPage = Args.EndOfPage Or FEndOfPage
                Exit For
            End If
        Next
        ' A second query, with Level equal to Count, stands for the row itself.
        If Not FEndOfPage Then
            Args = New TestEndOfPageEventArgs()
            Args.Level = Me.BreakLevels.Count
            Args.LevelsLeft = 0
            Args.EndOfPage = False
            Args.BreaksAfter = Me.BreakLevels.Count - FNextBreak
            Args.Row = DataTable.Rows(FRowNo)

            RaiseEvent OnTestEndOfPage(Args)
            FEndOfPage = Args.EndOfPage
        End If

    End Sub

    Private Sub DoAccumulate()
        Dim BreakLevel As Output.BreakLevel
        Dim Args As New TotalLevelAccumulateArgs
        Dim Level As Integer

        Args.Row = Me.DataTable.Rows(FRowNo)

        ' Every level's total receives each row, not only the innermost one.
        For Level = 0 To Me.BreakLevels.Count - 1
            Args.Level = Level
            BreakLevel = Me.BreakLevels(Level)
            If Not BreakLevel.Total Is Nothing Then
                BreakLevel.Total.Accumulate(Args)
            End If
        Next

    End Sub

    Private Sub DoHeaderOutPut()
        Dim BreakLevelNo As Integer
        Dim BreakLevel As Output.BreakLevel


        For BreakLevelNo = 0 To Me.BreakLevels.Count - 1
            BreakLevel = Me.BreakLevels(BreakLevelNo)
            If Not BreakLevel.OutPut Then
                RaiseEvent OnHeaderOutput(New HeaderOutputEventArgs With {.Row = DataTable.Rows(FRowNo), _
                                                                          .LevelName = Me.BreakLevels(BreakLevelNo).LevelName, _
                                                                          .Level = BreakLevelNo, _
                                                                          .LastLevel = BreakLevelNo = Me.BreakLevels.Count - 1, _
                                                                          .TotalLevel = BreakLevel.Total})
            End If
            ' Set even when nothing was raised, so each open level's header prints once per group
            ' or page.
            BreakLevel.OutPut = True
        Next

    End Sub

    Private Sub DoRowOutput()

        RaiseEvent OnRowOutput(New RowOutputEventArgs With {.Row = DataTable.Rows(FRowNo)})

    End Sub

    Public Property DataTable As DataTable

    Public Property BreakLevels As BreakLevels

    Public Property DoPrintFooterLastLevel As Boolean = True

    Private Sub DoFooterOutPut()
        Dim BreakLevelNo As Integer
        Dim BreakLevel As Output.BreakLevel


        If FNextBreak >= Me.BreakLevels.Count Then Exit Sub

        ' The enclosing level is credited with one more inner group whenever a level below it
        ' closes.
        If FNextBreak > 0 Then
            BreakLevel = Me.BreakLevels(FNextBreak - 1)
            BreakLevel.BreakCount += 1
        End If

        ' Innermost first, so footers nest from the inner group outwards.
        For BreakLevelNo = Me.BreakLevels.Count - 1 To FNextBreak Step -1
            BreakLevel = Me.BreakLevels(BreakLevelNo)
            BreakLevel.BreakCount += 1

            ' The innermost level's count only reaches 1, so it prints through
            ' DoPrintFooterLastLevel or DoPrintFooter. An outer level's count passes 1 only if an
            ' inner level already closed inside it, so a group holding one subgroup gets no footer
            ' unless DoPrintFooter is set.
            If (BreakLevelNo = Me.BreakLevels.Count - 1 AndAlso DoPrintFooterLastLevel) Or _
                BreakLevel.BreakCount > 1 Or _
                BreakLevel.DoPrintFooter Then
                RaiseEvent OnFooterOutput(New FooterOutputEventArgs With {.LevelName = BreakLevel.LevelName, _
                                                                          .Level = BreakLevelNo, _
                                                                          .Row = DataTable.Rows(FRowNo - 1), _
                                                                          .TotalLevel = BreakLevel.Total, _
                                                                          .LastLevel = BreakLevelNo = Me.BreakLevels.Count - 1})
            End If

            ' Ends the page after this footer; the next loop pass sees FEndOfPage and returns
            ' before writing another row.
            If BreakLevel.PageBreak Then
                FEndOfPage = True
            End If

        Next

        ' Closed levels start fresh: header pending, count zero, total cleared.
        For BreakLevelNo = FNextBreak To Me.BreakLevels.Count - 1
            BreakLevel = Me.BreakLevels(BreakLevelNo)
            BreakLevel.OutPut = False
            BreakLevel.BreakCount = 0
            If Not BreakLevel.Total Is Nothing Then
                BreakLevel.Total.Initialize()
            End If
        Next
    End Sub

#End Region 'Public Section

End Class

''' <summary>
''' EndOfPage is the handler's answer; the other fields describe where printing stands.
''' </summary>
Public Class TestEndOfPageEventArgs
    Public Level As Integer
    Public LevelsLeft As Integer
    Public BreaksAfter As Integer
    Public EndOfPage As Boolean
    Public Row As DataRow
End Class

Public Class HeaderOutputEventArgs
    Public Level As Integer
    Public LevelName As String
    Public Property TotalLevel As ITotalLevel
    Public Row As DataRow
    Public LastLevel As Boolean
End Class

Public Class RowOutputEventArgs
    Public Row As DataRow
End Class

Public Class FooterOutputEventArgs
    Public Level As Integer
    Public LevelName As String
    Public Row As DataRow
    Public TotalLevel As ITotalLevel
    Public LastLevel As Boolean
End Class

End Namespace
