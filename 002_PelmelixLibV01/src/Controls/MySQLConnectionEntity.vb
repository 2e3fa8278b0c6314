' Exposes the connection settings typed into this control's fields as properties, so callers can
' fill or read server, database, user, password, port and two flags without touching the controls
' themselves. Each getter and setter goes straight to its control, so the control's current
' contents are the only state.
Namespace Controls
Public Class MySQLConnectionEntity

    Public Property Server() As String
        Get
            Return txtServer.Text
        End Get
        Set(ByVal value As String)
            txtServer.Text = value
        End Set
    End Property

    Public Property Database() As String
        Get
            Return txtDatabase.Text
        End Get
        Set(ByVal value As String)
            txtDatabase.Text = value
        End Set
    End Property

    Public Property User() As String
        Get
            Return txtUser.Text
        End Get
        Set(ByVal value As String)
            txtUser.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Port stays text: no parsing or range check happens here, so a caller that turns it into a
    ''' number must handle empty or non-numeric input.
    ''' </summary>
    Public Property Port() As String
        Get
            Return txtPort.Text
        End Get
        Set(ByVal value As String)
            txtPort.Text = value
        End Set
    End Property

    Public Property RespectBinaryFlags() As Boolean
        Get
            Return chkRespectBinary.Checked
        End Get
        Set(ByVal value As Boolean)
            chkRespectBinary.Checked = value
        End Set
    End Property

    Public Property UseWebDB As Boolean
        Get
            Return chkWebDB.Checked
        End Get
        Set(ByVal value As Boolean)
            chkWebDB.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Empties the five text fields; the two check boxes keep whatever state they had.
    ''' </summary>
    Public Sub ClearControls()
        Server = String.Empty
        Port = String.Empty
        Database = String.Empty
        User = String.Empty
        Password = String.Empty
    End Sub

End Class
End Namespace
