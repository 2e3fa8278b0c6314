' Describes one table to be joined in a SELECT: the joined table and its optional alias, an
' optional master table, the key field lists on the master and joined sides, and the join type.
' DBSelectCommandBuilder hands lists of these to DBUtils.BuildSelectCommandText, which turns them
' into query text. This class only stores the values and checks none of them.
Namespace DB
Public Class DBJoin
    Private FTable As String
    Private FTableAlias As String
    ''' <summary>
    ''' Starts as an empty string, so the constructors that take no master table leave it empty
    ''' rather than Nothing. FTableAlias has no such default and stays Nothing when it is not given.
    ''' </summary>
    Private FMasterTable As String = String.Empty
    Private FKeyFieldsMestre As String
    Private FKeyFieldsJoin As String
    Private FJoinType As JoinType

    ''' <summary>
    ''' Leaves TableAlias as Nothing and MasterTable empty.
    ''' </summary>
    Public Sub New(ByVal ATable As String, _
                ByVal AKeyFieldsMestre As String, _
                ByVal AKeyFieldsJoin As String, _
                ByVal AJoinType As JoinType)
        MyBase.New()
        FTable = ATable
        FKeyFieldsMestre = AKeyFieldsMestre
        FKeyFieldsJoin = AKeyFieldsJoin
        FJoinType = AJoinType
    End Sub

    ''' <summary>
    ''' The only constructor that sets MasterTable; it takes all six fields from the arguments.
    ''' </summary>
    Public Sub New(ByVal ATable As String, _
                ByVal ATableAlias As String, _
                ByVal AMasterTable As String, _
                ByVal AKeyFieldsMestre As String, _
                ByVal AKeyFieldsJoin As String, _
                ByVal AJoinType As JoinType)
        MyBase.New()
        FTable = ATable
        FTableAlias = ATableAlias
        FMasterTable = AMasterTable
        FKeyFieldsMestre = AKeyFieldsMestre
        FKeyFieldsJoin = AKeyFieldsJoin
        FJoinType = AJoinType


    End Sub

    ''' <summary>
    ''' Sets an alias but leaves MasterTable empty; its parameters are the second constructor's
    ''' without AMasterTable.
    ''' </summary>
    Public Sub New(ByVal ATable As String, _
            ByVal ATableAlias As String, _
            ByVal AKeyFieldsMestre As String, _
            ByVal AKeyFieldsJoin As String, _
            ByVal AJoinType As JoinType)
        MyBase.New()
        FTable = ATable
        FTableAlias = ATableAlias
        FKeyFieldsMestre = AKeyFieldsMestre
        FKeyFieldsJoin = AKeyFieldsJoin
        FJoinType = AJoinType
    End Sub

    Public Property Table() As String
        Get
            Return FTable
        End Get
        Set(ByVal value As String)
            FTable = value
        End Set
    End Property

    Public Property TableAlias() As String
        Get
            Return FTableAlias
        End Get
        Set(ByVal value As String)
            FTableAlias = value
        End Set
    End Property

    Public Property MasterTable() As String
        Get
            Return FMasterTable
        End Get
        Set(ByVal value As String)
            FMasterTable = value
        End Set
    End Property



    Public Property KeyFieldsMestre() As String
        Get
            Return FKeyFieldsMestre
        End Get
        Set(ByVal value As String)
            FKeyFieldsMestre = value
        End Set
    End Property


    Public Property KeyFieldsJoin() As String
        Get
            Return FKeyFieldsJoin
        End Get
        Set(ByVal value As String)
            FKeyFieldsJoin = value
        End Set
    End Property


    Public Property JoinType() As JoinType
        Get
            Return FJoinType
        End Get
        Set(ByVal value As JoinType)
            FJoinType = value
        End Set
    End Property


End Class
End Namespace
