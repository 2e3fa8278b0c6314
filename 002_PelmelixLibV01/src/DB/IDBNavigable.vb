' Cursor-style navigation over a DataTable, with row position, count, empty and bound flags, and
' moves.
Namespace DB

    Interface IDBNavigable

        ReadOnly Property DataTable As DataTable
        ''' <summary>
        ''' Row position is a settable Long, unlike the read-only RowCount.
        ''' </summary>
        Property RowNo() As Long
        ReadOnly Property RowCount() As Long
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property BOF As Boolean
        ReadOnly Property EOF As Boolean
        Sub PriorRow()
        Sub NextRow()
        Sub FirstRow()
        Sub LastRow()

    End Interface

End Namespace
