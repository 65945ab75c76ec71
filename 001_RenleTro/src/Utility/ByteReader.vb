' Reads binary data from an in-memory byte array, adding a selectable byte order, peeking and
' counted reads into strings, arrays and lists on top of BinaryReader. Each multi-byte integer
' read takes raw bytes from the base reader, passes them through ReverseIfBigEndian according to
' mIsLittleEndian, and converts them with BitConverter. The peek, array and list helpers all call
' those overridden reads, so they follow the same byte order. IsLittleEndian may be changed
' between reads and applies from the next read on.
Namespace Utility
    Public Class ByteReader : Inherits IO.BinaryReader
        ''' <summary>
        ''' False by default, so a reader built without the flag treats the data as big-endian and
        ''' reverses every multi-byte integer.
        ''' </summary>
        Protected mIsLittleEndian As Boolean = False

#Region "Constructors"
        Public Sub New(ByVal Data As Byte())
            MyBase.New(New System.IO.MemoryStream(Data))
        End Sub

        Public Sub New(ByVal Data As Byte(), ByVal IsLittleEndian As Boolean)
            MyBase.New(New System.IO.MemoryStream(Data))
            mIsLittleEndian = IsLittleEndian
        End Sub
#End Region

#Region "Properties"
        Public Property IsLittleEndian() As Boolean
            Get
                Return mIsLittleEndian
            End Get
            Set(ByVal Value As Boolean)
                mIsLittleEndian = Value
            End Set
        End Property

        ''' <summary>
        ''' True once every byte has been consumed; it stays False while only part of a value
        ''' remains, so it does not promise that a full integer can still be read.
        ''' </summary>
        Public ReadOnly Property EndOfData() As Boolean
            Get
                Return BaseStream.Position = BaseStream.Length
            End Get
        End Property

        Public ReadOnly Property Position() As Long
            Get
                Return BaseStream.Position
            End Get
        End Property
        Public ReadOnly Property Length() As Long
            Get
                Return BaseStream.Length
            End Get
        End Property
        ''' <summary>
        ''' Counts bytes, not values: with Length 10 and Position 6 it is 4, enough for one UInt32
        ''' or two UInt16 reads.
        ''' </summary>
        Public ReadOnly Property BytesRemaining() As Long
            Get
                Return Length - Position
            End Get
        End Property
#End Region

#Region "Peek"
        ''' <summary>
        ''' Each Peek saves the stream position, reads through the normal read path and restores the
        ''' position, so the value honours IsLittleEndian and the next read returns the same bytes.
        ''' </summary>
        Public Overridable Function PeekByte() As Byte
            Dim TempPos As Long = BaseStream.Position
            PeekByte = ReadByte()
            BaseStream.Position = TempPos
        End Function
        Public Overridable Function PeekUInt16() As UInt16
            Dim TempPos As Long = BaseStream.Position
            PeekUInt16 = ReadUInt16()
            BaseStream.Position = TempPos
        End Function
        Public Overridable Function PeekUInt32() As UInt32
            Dim TempPos As Long = BaseStream.Position
            PeekUInt32 = ReadUInt32()
            BaseStream.Position = TempPos
        End Function
#End Region

#Region "Read Counted"
        ''' <summary>
        ''' Reads exactly Count bytes, not characters, and decodes them, with UTF-8 as the default;
        ''' there is no length prefix, so the caller must already know the byte count, for example
        ''' from a preceding ReadUInt16. Near the end of the stream ReadBytes returns fewer bytes
        ''' and those are decoded without an error.
        ''' </summary>
        Public Overloads Function ReadString(ByVal Count As UInt16, Optional ByVal Encoding As System.Text.Encoding = Nothing) As String
            If Encoding Is Nothing Then Encoding = Text.Encoding.UTF8

            Dim Bytes As Byte() = ReadBytes(Count)
            Return Encoding.GetString(Bytes, 0, Bytes.Length)
        End Function
#End Region

#Region "Read Uncounted"
        ''' <summary>
        ''' When fewer bytes remain than the value needs, ReadBytes returns a shorter array and
        ''' BitConverter throws an ArgumentException or a subclass of it, not the
        ''' EndOfStreamException of the base reader.
        ''' </summary>
        Public Overrides Function ReadInt16() As Short
            Dim b As Byte() = MyBase.ReadBytes(2)
            ' With the default big-endian flag on a little-endian host, bytes 01 02 are reversed
            ' to 02 01, which BitConverter reads in host order as 0x0102 = 258.
            ReverseIfBigEndian(b)
            Return BitConverter.ToInt16(b, 0)
        End Function
        Public Overrides Function ReadInt32() As Integer
            Dim b As Byte() = MyBase.ReadBytes(4)
            ReverseIfBigEndian(b)
            Return BitConverter.ToInt32(b, 0)
        End Function
        Public Overrides Function ReadInt64() As Long
            Dim b As Byte() = MyBase.ReadBytes(8)
            ReverseIfBigEndian(b)
            Return BitConverter.ToInt64(b, 0)
        End Function
        Public Overrides Function ReadUInt16() As UInt16
            Dim b As Byte() = MyBase.ReadBytes(2)
            ReverseIfBigEndian(b)
            Return BitConverter.ToUInt16(b, 0)
        End Function
        Public Overrides Function ReadUInt32() As UInt32
            Dim b As Byte() = MyBase.ReadBytes(4)
            ReverseIfBigEndian(b)
            Return BitConverter.ToUInt32(b, 0)
        End Function
        Public Overrides Function ReadUInt64() As UInt64
            Dim b As Byte() = MyBase.ReadBytes(8)
            ReverseIfBigEndian(b)
            Return BitConverter.ToUInt64(b, 0)
        End Function
#End Region

#Region "Read Uncounted Array"
        ''' <summary>
        ''' A count of zero gives an empty array, since Array(-1) has no elements; each element is
        ''' read in turn through the byte-order-aware ReadInt16.
        ''' </summary>
        Public Function ReadInt16Array(ByVal count As Integer) As Int16()
            Dim Array(count - 1) As Int16
            For i As Integer = 0 To count - 1
                Array(i) = ReadInt16()
            Next
            Return Array
        End Function

        Public Function ReadInt32Array(ByVal count As Integer) As Int32()
            Dim Array(count - 1) As Int32
            For i As Integer = 0 To count - 1
                Array(i) = ReadInt32()
            Next
            Return Array
        End Function

        Public Function ReadInt64Array(ByVal count As Integer) As Int64()
            Dim Array(count - 1) As Int64
            For i As Integer = 0 To count - 1
                Array(i) = ReadInt64()
            Next
            Return Array
        End Function

        Public Function ReadUInt16Array(ByVal count As Integer) As UInt16()
            Dim Array(count - 1) As UInt16
            For i As Integer = 0 To count - 1
                Array(i) = ReadUInt16()
            Next
            Return Array
        End Function

        Public Function ReadUInt32Array(ByVal count As Integer) As UInt32()
            Dim Array(count - 1) As UInt32
            For i As Integer = 0 To count - 1
                Array(i) = ReadUInt32()
            Next
            Return Array
        End Function

        Public Function ReadUInt64Array(ByVal count As Integer) As UInt64()
            Dim Array(count - 1) As UInt64
            For i As Integer = 0 To count - 1
                Array(i) = ReadUInt64()
            Next
            Return Array
        End Function
#End Region

#Region "Read Uncounted List"
        ''' <summary>
        ''' Uses the inherited ReadChar, which decodes with the base reader's encoding (UTF-8 for
        ''' these constructors), so one character may take more than one byte and IsLittleEndian
        ''' does not apply.
        ''' </summary>
        Public Function ReadCharList(ByVal count As Integer) As List(Of Char)
            Dim List As New List(Of Char)
            For i As Integer = 0 To count - 1
                List.Add(ReadChar())
            Next
            Return List
        End Function

        ''' <summary>
        ''' A count of zero or less skips the loop and returns an empty list.
        ''' </summary>
        Public Function ReadInt16List(ByVal count As Integer) As List(Of Int16)
            Dim List As New List(Of Int16)
            For i As Integer = 0 To count - 1
                List.Add(ReadInt16())
            Next
            Return List
        End Function

        Public Function ReadInt32List(ByVal count As Integer) As List(Of Int32)
            Dim List As New List(Of Int32)
            For i As Integer = 0 To count - 1
                List.Add(ReadInt32())
            Next
            Return List
        End Function

        Public Function ReadInt64List(ByVal count As Integer) As List(Of Int64)
            Dim List As New List(Of Int64)
            For i As Integer = 0 To count - 1
                List.Add(ReadInt64())
            Next
            Return List
        End Function

        ''' <summary>
        ''' Single bytes have no order to reverse, so this just collects base ReadByte results; at
        ''' the end of the stream ReadByte throws EndOfStreamException.
        ''' </summary>
        Public Function ReadByteList(ByVal count As Integer) As List(Of Byte)
            Dim List As New List(Of Byte)
            For i As Integer = 0 To count - 1
                List.Add(ReadByte())
            Next
            Return List
        End Function

        Public Function ReadUInt16List(ByVal count As Integer) As List(Of UInt16)
            Dim List As New List(Of UInt16)
            For i As Integer = 0 To count - 1
                List.Add(ReadUInt16())
            Next
            Return List
        End Function

        Public Function ReadUInt32List(ByVal count As Integer) As List(Of UInt32)
            Dim List As New List(Of UInt32)
            For i As Integer = 0 To count - 1
                List.Add(ReadUInt32())
            Next
            Return List
        End Function

        Public Function ReadUInt64List(ByVal count As Integer) As List(Of UInt64)
            Dim List As New List(Of UInt64)
            For i As Integer = 0 To count - 1
                List.Add(ReadUInt64())
            Next
            Return List
        End Function
#End Region

#Region "Private Support Functions"
        ''' <summary>
        ''' Reverses the array in place before conversion; only the integer reads above call it, so
        ''' single bytes, characters and the other inherited reads are never reordered.
        ''' </summary>
        Private Sub ReverseIfBigEndian(ByVal data As Byte())
            If Not mIsLittleEndian Then
                Array.Reverse(data)
            End If
        End Sub
#End Region
    End Class
End Namespace
