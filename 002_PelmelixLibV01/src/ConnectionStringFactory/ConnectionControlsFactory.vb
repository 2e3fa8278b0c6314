' Base for the panel factories, each of which pairs a Windows Forms UserControl with a connection
' string parser for the same provider name. The constructor stores the name, gets the parser from
' ConnectionStringParserFactories, then calls the derived CreateControls, so both are set before
' it returns. Derived classes copy values between the panel and the parser's builder in either
' direction.
Imports System.Windows.Forms

Namespace ConnectionStringFactory
    Public MustInherit Class ConnectionControlsFactory
        Private FControl As UserControl
        Private FProviderName As String
        Private FConnectionStringParser As ConnectionStringParserFactory

        Public Sub New(ByVal AProviderName As String)
            Me.FProviderName = AProviderName
            ' The parser is made before CreateControls. CreateControls is an overridable call made
            ' from this constructor, so a derived override runs before the derived constructor's
            ' own body.
            Inicializar()
            CreateControls()
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Changing the name later rebuilds neither the parser nor the panel.
        ''' </summary>
        Public Property ProviderName() As String
            Get
                Return Me.FProviderName
            End Get
            Set(ByVal value As String)
                Me.FProviderName = value
            End Set
        End Property

        Public Property Control() As UserControl
            Get
                Return Me.FControl
            End Get
            Set(ByVal value As UserControl)
                Me.FControl = value
            End Set
        End Property

        Public Property ConnectionStringParser() As ConnectionStringParserFactory
            Get
                Return Me.FConnectionStringParser
            End Get
            Set(ByVal value As ConnectionStringParserFactory)
                Me.FConnectionStringParser = value
            End Set
        End Property
#End Region

        Private Sub Inicializar()
            CreateConnectionStringParserFactory()
        End Sub

        Private Sub CreateConnectionStringParserFactory()
            Me.FConnectionStringParser = ConnectionStringParserFactories.GetFactory(ProviderName)
        End Sub

        Public MustOverride Sub CreateControls()
        Public MustOverride Sub ClearControls()
        Public MustOverride Sub ControlsToConnectionString()
        Public MustOverride Sub ConnectionStringToControls(ByVal AConnectionString As String)
    End Class

End Namespace
