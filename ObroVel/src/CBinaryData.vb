Imports System.IO

''' <summary>
''' One message of the OmniData protocol: a command and numbered fields of simple values and arrays.
''' On the wire: the length of what follows (Int32), the command byte, the number of fields (Int16),
''' then each field as its number, its kind and its value (arrays with their length first).
''' </summary>
Public Class CBinaryData

    ''' <summary>
    ''' The kind byte on the wire keeps one of these numbers in its low seven bits, and bit &amp;H80
    ''' marks an array. Each number is also the index of its type in maTypes, and KindOf relies on
    ''' that.
    ''' </summary>
    Private Enum enuKind As Byte
        enuByte = 1
        enuShort = 2
        enuInt = 3
        enuSingle = 4
        enuDate = 5
        enuString = 6
    End Enum

    ''' <summary>
    ''' Values are keyed by field number, so setting a field again replaces its value. The sorted
    ''' order makes WriteTo write fields by ascending number. Each value is one boxed simple value
    ''' or a whole array.
    ''' </summary>
    Private ReadOnly mcolFields As New SortedDictionary(Of Byte, Object)

    ''' <summary>
    ''' The command goes out as a single byte through CByte, so its value must fit in 0 to 255.
    ''' </summary>
    Public Property Type() As enuDataCommand

    Public Sub SetByte(ByVal nField As Byte, ByVal nValue As Byte)
        mcolFields(nField) = nValue
    End Sub
    Public Sub SetShort(ByVal nField As Byte, ByVal nValue As Short)
        mcolFields(nField) = nValue
    End Sub
    Public Sub SetInt(ByVal nField As Byte, ByVal nValue As Integer)
        mcolFields(nField) = nValue
    End Sub
    Public Sub SetSingle(ByVal nField As Byte, ByVal fValue As Single)
        mcolFields(nField) = fValue
    End Sub
    Public Sub SetDate(ByVal nField As Byte, ByVal dValue As Date)
        mcolFields(nField) = dValue
    End Sub
    Public Sub SetString(ByVal nField As Byte, ByVal sValue As String)
        ' A Nothing string is stored as an empty string, so WriteTo and GetString never meet
        ' Nothing for a single string.
        mcolFields(nField) = If(sValue, "")
    End Sub
    Public Sub SetByteArray(ByVal nField As Byte, ByVal anValue() As Byte)
        mcolFields(nField) = anValue
    End Sub
    Public Sub SetIntArray(ByVal nField As Byte, ByVal anValue() As Integer)
        mcolFields(nField) = anValue
    End Sub
    Public Sub SetSingleArray(ByVal nField As Byte, ByVal afValue() As Single)
        mcolFields(nField) = afValue
    End Sub
    Public Sub SetDateArray(ByVal nField As Byte, ByVal adValue() As Date)
        mcolFields(nField) = adValue
    End Sub
    Public Sub SetStringArray(ByVal nField As Byte, ByVal asValue() As String)
        mcolFields(nField) = asValue
    End Sub

    Public Function GetByte(ByVal nField As Byte) As Byte
        ' The getters convert the boxed value rather than cast it. A field stored as a Short can
        ' therefore be read with GetInt. A missing field throws from GetField.
        Return CByte(GetField(nField))
    End Function
    Public Function GetShort(ByVal nField As Byte) As Short
        Return CShort(GetField(nField))
    End Function
    Public Function GetInt(ByVal nField As Byte) As Integer
        Return CInt(GetField(nField))
    End Function
    Public Function GetSingle(ByVal nField As Byte) As Single
        Return CSng(GetField(nField))
    End Function
    Public Function GetDate(ByVal nField As Byte) As Date
        Return CDate(GetField(nField))
    End Function
    Public Function GetString(ByVal nField As Byte) As String
        Return CStr(GetField(nField))
    End Function
    Public Function GetByteArray(ByVal nField As Byte) As Byte()
        ' DirectCast needs the exact array type. An Integer() field read through GetSingleArray
        ' throws InvalidCastException.
        Return DirectCast(GetField(nField), Byte())
    End Function
    Public Function GetIntArray(ByVal nField As Byte) As Integer()
        Return DirectCast(GetField(nField), Integer())
    End Function
    Public Function GetSingleArray(ByVal nField As Byte) As Single()
        Return DirectCast(GetField(nField), Single())
    End Function
    Public Function GetDateArray(ByVal nField As Byte) As Date()
        Return DirectCast(GetField(nField), Date())
    End Function
    Public Function GetStringArray(ByVal nField As Byte) As String()
        Return DirectCast(GetField(nField), String())
    End Function

    ''' <summary>
    ''' This is True only for a single Date. A Date array in the field gives False.
    ''' </summary>
    Public Function FindDate(ByVal nField As Byte) As Boolean
        Return mcolFields.ContainsKey(nField) AndAlso TypeOf mcolFields(nField) Is Date
    End Function

    Public Function FindField(ByVal nField As Byte) As Boolean
        Return mcolFields.ContainsKey(nField)
    End Function

    ''' <summary>
    ''' A missing field throws CNSException with enuInternetError, naming the field number and the
    ''' command.
    ''' </summary>
    Private Function GetField(ByVal nField As Byte) As Object
        If Not mcolFields.ContainsKey(nField) Then
            Throw New CNSException(enuNSError.enuInternetError, String.Format("Field {0} missing from message {1}.", nField, Type))
        End If
        Return mcolFields(nField)
    End Function

    ''' <summary>
    ''' Writes the message whole to the stream.
    ''' </summary>
    Public Sub WriteTo(ByVal oStream As Stream)
        ' The body is built in memory first, so that its length can be written ahead of it.
        Dim oBuffer As New MemoryStream
        Dim oWriter As New BinaryWriter(oBuffer)

        oWriter.Write(CByte(Type))
        oWriter.Write(CShort(mcolFields.Count))
        For Each oField As KeyValuePair(Of Byte, Object) In mcolFields
            oWriter.Write(oField.Key)
            ' A single value is wrapped in a one-element array, so the same loop writes single
            ' values and arrays.
            Dim oValues As Array = If(TypeOf oField.Value Is Array, DirectCast(oField.Value, Array), New Object() {oField.Value})
            Dim oElementType As System.Type = If(TypeOf oField.Value Is Array, oField.Value.GetType().GetElementType(), oField.Value.GetType())
            ' The kind byte for an array of Single is 4 Or &H80 = &H84. A single Integer gives 3.
            oWriter.Write(CByte(KindOf(oElementType) Or If(TypeOf oField.Value Is Array, &H80, 0)))
            ' Only arrays carry an Int32 element count. ReadFrom reads a single value as a count
            ' of 1.
            If TypeOf oField.Value Is Array Then oWriter.Write(oValues.Length)
            For Each oValue As Object In oValues
                Select Case KindOf(oElementType)
                    Case enuKind.enuByte : oWriter.Write(CByte(oValue))
                    Case enuKind.enuShort : oWriter.Write(CShort(oValue))
                    Case enuKind.enuInt : oWriter.Write(CInt(oValue))
                    Case enuKind.enuSingle : oWriter.Write(CSng(oValue))
                    ' A date is sent as its Int64 ticks, and ReadFrom rebuilds it with New
                    ' Date(ticks). Its DateTimeKind is not carried.
                    Case enuKind.enuDate : oWriter.Write(CDate(oValue).Ticks)
                    ' BinaryWriter writes a string with its length first, and
                    ' BinaryReader.ReadString in ReadFrom reads it back.
                    Case enuKind.enuString : oWriter.Write(If(CStr(oValue), ""))
                End Select
            Next
        Next
        oWriter.Flush()

        ' The prefix counts the body only, not its own 4 bytes. A message with no fields has a
        ' body of 3 bytes: the command byte plus the Int16 count.
        Dim abLength() As Byte = BitConverter.GetBytes(CInt(oBuffer.Length))
        oStream.Write(abLength, 0, 4)
        oBuffer.WriteTo(oStream)
    End Sub

    ''' <summary>
    ''' Reads one whole message from the stream; Nothing when the stream ends before it.
    ''' </summary>
    Public Shared Function ReadFrom(ByVal oStream As Stream) As CBinaryData
        ' This returns Nothing if the stream ends before the 4 length bytes. It also returns
        ' Nothing if the stream ends inside the body, and the bytes already read are then
        ' consumed.
        Dim abLength() As Byte = ReadBytes(oStream, 4)
        If abLength Is Nothing Then Return Nothing
        Dim abBody() As Byte = ReadBytes(oStream, BitConverter.ToInt32(abLength, 0))
        If abBody Is Nothing Then Return Nothing

        Dim oReader As New BinaryReader(New MemoryStream(abBody))
        Dim oData As New CBinaryData
        oData.Type = CType(oReader.ReadByte(), enuDataCommand)
        ' The field count is read once, as the loop's upper bound. A count of zero leaves the
        ' message with no fields.
        For nIndex As Integer = 1 To oReader.ReadInt16()
            Dim nField As Byte = oReader.ReadByte()
            Dim nKind As Byte = oReader.ReadByte()
            Dim bArray As Boolean = (nKind And &H80) <> 0
            Dim nCount As Integer = If(bArray, oReader.ReadInt32(), 1)
            ' The array is created with the element type from maTypes. Arrays therefore come back
            ' as Integer(), Single() and so on, which the DirectCast getters require.
            Dim oValues As Array = Array.CreateInstance(maTypes(nKind And &H7F), nCount)
            For nValue As Integer = 0 To nCount - 1
                Select Case CType(nKind And &H7F, enuKind)
                    Case enuKind.enuByte : oValues.SetValue(oReader.ReadByte(), nValue)
                    Case enuKind.enuShort : oValues.SetValue(oReader.ReadInt16(), nValue)
                    Case enuKind.enuInt : oValues.SetValue(oReader.ReadInt32(), nValue)
                    Case enuKind.enuSingle : oValues.SetValue(oReader.ReadSingle(), nValue)
                    Case enuKind.enuDate : oValues.SetValue(New Date(oReader.ReadInt64()), nValue)
                    Case enuKind.enuString : oValues.SetValue(oReader.ReadString(), nValue)
                End Select
            Next
            ' A single value is unwrapped from its one-element array, so it is stored just as a
            ' Set call would store it.
            oData.mcolFields(nField) = If(bArray, oValues, oValues.GetValue(0))
        Next
        Return oData
    End Function

    Private Shared Function ReadBytes(ByVal oStream As Stream, ByVal nCount As Integer) As Byte()
        ' With nCount 0 this is an empty array, and the loop returns it at once rather than
        ' Nothing.
        Dim abData(nCount - 1) As Byte
        Dim nRead As Integer
        ' Stream.Read may return fewer bytes than asked for, so the loop reads until all have
        ' arrived. A return of 0 means the stream has ended.
        Do While nRead < nCount
            Dim nGot As Integer = oStream.Read(abData, nRead, nCount - nRead)
            If nGot = 0 Then Return Nothing
            nRead += nGot
        Loop
        Return abData
    End Function

    ''' <summary>
    ''' The type of each kind of value, by its number.
    ''' </summary>
    Private Shared ReadOnly maTypes() As System.Type = {Nothing, GetType(Byte), GetType(Short), GetType(Integer), GetType(Single), GetType(Date), GetType(String)}

    ''' <summary>
    ''' A kind is the index of its type in maTypes, and index 0 is Nothing, so no real type maps to
    ''' kind 0. A type not in the table gives -1.
    ''' </summary>
    Private Shared Function KindOf(ByVal oType As System.Type) As enuKind
        Return CType(Array.IndexOf(maTypes, oType), enuKind)
    End Function

End Class
