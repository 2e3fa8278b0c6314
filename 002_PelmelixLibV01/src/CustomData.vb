' Provides typed get/set helpers for settings stores that keep one row per key with several value
' columns. Subclasses supply only SetData and GetData. The helpers choose the column: DESVALUE for
' strings and booleans, NUMVALUE for numbers, DATVALUE for dates and DESOBJECT for XML-serialized
' objects. Each getter turns a missing value into a result specific to its type.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Public MustInherit Class CustomData

  Protected Sub New()
  End Sub

  Public MustOverride Sub SetData(ByVal AKeyName As String, ByVal AColumnName As String, ByVal AValue As Object)
  Public MustOverride Function GetData(ByVal AKeyName As String, ByVal AField As String) As Object

  Public Function GetBoolean(ByVal AParamName As String) As Boolean
    Dim AValue As Object = GetData(AParamName, "DESVALUE")
    ' Booleans are kept as text. A missing value returns Nothing, which as a Boolean is False, so
    ' an absent key reads as False.
    If AValue = Nothing Then Return Nothing
    Return AValue.ToString.Equals(Boolean.TrueString)
  End Function
  Public Sub SetBoolean(ByVal AParamName As String, ByVal AValue As Boolean)
    Me.SetData(AParamName, "DESVALUE", AValue.ToString)
  End Sub
  Public Function GetDouble(ByVal AParamName As String) As Double
    Dim AValue As Object = GetData(AParamName, "NUMVALUE")
    ' A missing key or null column gives Double.MinValue as a sentinel, because the Double return
    ' type cannot carry Nothing. The Int32, Int64 and Decimal getters do the same with their own
    ' MinValue.
    If AValue Is Nothing Then Return Double.MinValue Else Return Convert.ToDouble(AValue)
  End Function
  Public Sub SetDouble(ByVal AParamName As String, ByVal AValue As Double)
    Me.SetData(AParamName, "NUMVALUE", AValue)
  End Sub
  Public Function GetInt32(ByVal AParamName As String) As Int32
    Dim AValue As Object = GetData(AParamName, "NUMVALUE")
    If AValue Is Nothing Then Return Int32.MinValue Else Return Convert.ToInt32(AValue)
  End Function
  Public Sub SetInt32(ByVal AParamName As String, ByVal AValue As Int32)
    Me.SetData(AParamName, "NUMVALUE", AValue)
  End Sub
  Public Function GetInt64(ByVal AParamName As String) As Int64
    Dim AValue As Object = GetData(AParamName, "NUMVALUE")
    If AValue Is Nothing Then Return Int64.MinValue Else Return Convert.ToInt64(AValue)
  End Function
  Public Sub SetInt64(ByVal AParamName As String, ByVal AValue As Int64)
    Me.SetData(AParamName, "NUMVALUE", AValue)
  End Sub
  Public Function GetDecimal(ByVal AParamName As String) As Decimal
    Dim AValue As Object = GetData(AParamName, "NUMVALUE")
    If AValue Is Nothing Then Return Decimal.MinValue Else Return Convert.ToDecimal(AValue)
  End Function
  Public Sub SetDecimal(ByVal AParamName As String, ByVal AValue As Decimal)
    Me.SetData(AParamName, "NUMVALUE", AValue)
  End Sub
  Public Function GetString(ByVal AParamName As String) As String
    Dim AValue As Object = GetData(AParamName, "DESVALUE")
    If AValue = Nothing Then Return Nothing Else Return AValue.ToString
  End Function
  Public Sub SetString(ByVal AParamName As String, ByVal AValue As String)
    Me.SetData(AParamName, "DESVALUE", AValue)
  End Sub
  Public Function GetDateTime(ByVal AParamName As String) As DateTime
    Dim AValue As Object = GetData(AParamName, "DATVALUE")
    If AValue = Nothing Then Return DateTime.MinValue Else Return Convert.ToDateTime(AValue)
  End Function
  Public Sub SetDateTime(ByVal AParamName As String, ByVal AValue As DateTime)
    Me.SetData(AParamName, "DATVALUE", AValue)
  End Sub
  Public Function GetObject(Of T)(ByVal AParamName As String) As T
    Dim serializer As New XmlSerializer(GetType(T))
    Dim Value As Object = GetData(AParamName, "DESOBJECT")
    If Value <> Nothing Then
      ' The stored XML text is turned back into UTF-8 bytes, matching how SetObject decoded it.
      ' DTD processing is prohibited and no resolver is set, so the reader fetches no external
      ' entities.
      Dim stream As Stream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(Value.ToString))
      Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
      Using reader As XmlReader = XmlReader.Create(stream, settings)
        Return DirectCast(serializer.Deserialize(reader), T)
      End Using
    Else
      ' Nothing becomes the default of T: null for reference types, zero-filled for value types.
      Return Nothing
    End If
  End Function
  Public Sub SetObject(Of T)(ByVal AParamName As String, ByVal AValue As T)
    Dim serializer As New XmlSerializer(GetType(T))
    Dim stream As New MemoryStream
    serializer.Serialize(stream, AValue)
    ' The serialized bytes are decoded as UTF-8 into the text stored in DESOBJECT, which GetObject
    ' re-encodes the same way.
    Me.SetData(AParamName, "DESOBJECT", Encoding.UTF8.GetString(stream.ToArray))
  End Sub
End Class
