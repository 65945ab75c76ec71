' Builds binary data in a MemoryStream, writing multi-byte integers in a selectable byte order so
' that a ByteReader with the same IsLittleEndian setting reads them back. Integer writes convert
' with BitConverter, pass the bytes through CheckEndianness and hand them to the base writer. The
' array and list overloads loop over, or convert to, those scalar writes, while bytes, booleans
' and characters go straight to the base writer. Data copies out what has been written so far.
Namespace Utility
    Public Class ByteWriter : Inherits IO.BinaryWriter
        ''' <summary>
        ''' False by default, so integers are written big-endian unless the flag is set before
        ''' writing.
        ''' </summary>
        Protected mIsLittleEndian As Boolean = False

#Region "Constructors"
        Public Sub New()
            MyBase.New(New System.IO.MemoryStream())
        End Sub

        Public Sub New(ByVal IsLittleEndian As Boolean)
            MyBase.New(New System.IO.MemoryStream())
            mIsLittleEndian = IsLittleEndian
        End Sub

        ''' <summary>
        ''' A MemoryStream over a supplied array cannot grow, so writing past the array's length
        ''' throws NotSupportedException, and Data then returns the whole array, including bytes
        ''' that were never overwritten.
        ''' </summary>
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
        ''' ToArray returns a copy of every byte up to the stream's length, whatever the current
        ''' position is, so changing the result does not change the stream.
        ''' </summary>
        Public ReadOnly Property Data() As Byte()
            Get
                Return CType(BaseStream, System.IO.MemoryStream).ToArray()
            End Get
        End Property
#End Region

#Region "Write Uncounted"
        ''' <summary>
        ''' These pass-throughs write single bytes or characters, which have no byte order;
        ''' characters are encoded with the base writer's encoding (UTF-8 with these constructors).
        ''' </summary>
        Public Overrides Sub Write(ByVal value As Boolean)
            MyBase.Write(value)
        End Sub
        Public Overrides Sub Write(ByVal value As Byte)
            MyBase.Write(value)
        End Sub
        Public Overrides Sub Write(ByVal buffer() As Byte)
            MyBase.Write(buffer)
        End Sub
        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal index As Integer, ByVal count As Integer)
            MyBase.Write(buffer, index, count)
        End Sub
        Public Overrides Sub Write(ByVal ch As Char)
            MyBase.Write(ch)
        End Sub
        Public Overrides Sub Write(ByVal chars() As Char)
            MyBase.Write(chars)
        End Sub
        Public Overrides Sub Write(ByVal chars() As Char, ByVal index As Integer, ByVal count As Integer)
            MyBase.Write(chars, index, count)
        End Sub
        Public Overrides Sub Write(ByVal value As Int32)
            Dim b As Byte() = BitConverter.GetBytes(value)
            CheckEndianness(b)
            MyBase.Write(b)
        End Sub
        Public Overrides Sub Write(ByVal value As Int64)
            Dim b As Byte() = BitConverter.GetBytes(value)
            CheckEndianness(b)
            MyBase.Write(b)
        End Sub
        Public Overrides Sub Write(ByVal value As SByte)
            MyBase.Write(value)
        End Sub
        ''' <summary>
        ''' With the default flag on a little-endian host, 258 (0x0102) comes from BitConverter as
        ''' 02 01 and is reversed to 01 02.
        ''' </summary>
        Public Overrides Sub Write(ByVal value As Int16)
            Dim b As Byte() = BitConverter.GetBytes(value)
            CheckEndianness(b)
            MyBase.Write(b)
        End Sub
        ''' <summary>
        ''' Writes only the encoded bytes, with UTF-8 as the default and no length prefix, unlike
        ''' the base writer's length-prefixed string, so a reader needs the byte count, for example
        ''' via ByteReader.ReadString(Count).
        ''' </summary>
        Public Overloads Sub Write(ByVal value As String, Optional ByVal Encoding As Text.Encoding = Nothing)
            If Encoding Is Nothing Then Encoding = Text.Encoding.UTF8
            Write(Encoding.GetBytes(value))
        End Sub
        Public Overrides Sub Write(ByVal value As UInt32)
            Dim b As Byte() = BitConverter.GetBytes(value)
            CheckEndianness(b)
            MyBase.Write(b)
        End Sub
        Public Overrides Sub Write(ByVal value As UInt64)
            Dim b As Byte() = BitConverter.GetBytes(value)
            CheckEndianness(b)
            MyBase.Write(b)
        End Sub
        Public Overrides Sub Write(ByVal value As UInt16)
            Dim b As Byte() = BitConverter.GetBytes(value)
            CheckEndianness(b)
            MyBase.Write(b)
        End Sub
#End Region

#Region "Write Uncounted Array"
        ''' <summary>
        ''' Each element goes through the scalar overload, so the byte order applies per element; an
        ''' empty array writes nothing.
        ''' </summary>
        Public Overloads Sub Write(ByVal values() As Int16)
            For Each Value As Int16 In values
                Write(Value)
            Next
        End Sub
        Public Overloads Sub Write(ByVal values() As Int32)
            For Each Value As Int32 In values
                Write(Value)
            Next
        End Sub
        Public Overloads Sub Write(ByVal values() As Int64)
            For Each Value As Int64 In values
                Write(Value)
            Next
        End Sub
        Public Overloads Sub Write(ByVal values() As UInt16)
            For Each Value As UInt16 In values
                Write(Value)
            Next
        End Sub
        Public Overloads Sub Write(ByVal values() As UInt32)
            For Each Value As UInt32 In values
                Write(Value)
            Next
        End Sub
        Public Overloads Sub Write(ByVal values() As UInt64)
            For Each Value As UInt64 In values
                Write(Value)
            Next
        End Sub
#End Region

#Region "Write Uncounted List"
        ''' <summary>
        ''' A byte list is written raw through Write(Byte()); the other list overloads go to the
        ''' array overloads above and so keep the byte order.
        ''' </summary>
        Public Overloads Sub Write(ByVal values As List(Of Byte))
            Write(values.ToArray)
        End Sub
        Public Overloads Sub Write(ByVal values As List(Of UInt16))
            Write(values.ToArray)
        End Sub
        Public Overloads Sub Write(ByVal values As List(Of UInt32))
            Write(values.ToArray)
        End Sub
        Public Overloads Sub Write(ByVal values As List(Of UInt64))
            Write(values.ToArray)
        End Sub
#End Region

#Region "Private Support Functions"
        ''' <summary>
        ''' Reverses in place the new array from BitConverter.GetBytes, so no caller data is
        ''' changed.
        ''' </summary>
        Private Sub CheckEndianness(ByVal data As Byte())
            If Not mIsLittleEndian Then
                Array.Reverse(data)
            End If
        End Sub
#End Region
    End Class
End Namespace
