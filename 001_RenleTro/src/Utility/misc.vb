Namespace Utility
    <HideModuleName()>
    Public Module Misc
        ''' <summary>Converts an unsigned byte to a signed byte</summary>
        ''' <param name="b">The byte to convert</param>
        Public Function ByteToSByte(ByVal b As Byte) As SByte
            ' Values 0 to 127 are unchanged. Values 128 to 255 map to b - 256, e.g. 200 becomes
            ' -56 and 255 becomes -1.
            If b < 128 Then
                Return CSByte(b)
            End If
            Return CSByte(-256 + b)
        End Function

        ''' <summary>Converts a hex string to a byte array</summary>
        ''' <param name="HexString">The hex string to convert</param>
        ''' <returns>The byte array, consisting of 1 byte per 2 characters in the HexString parameter</returns>
        Public Function HexStringToByteArray(ByVal HexString As String) As Byte()
            If HexString Is Nothing Then Return Nothing
            If HexString.Length = 0 Then Return New Byte() {}
            Dim Length As Integer = (HexString.Length + 1) \ 2
            ' An odd-length string gets a leading zero, e.g. "ABC" becomes "0ABC", giving {&H0A,
            ' &HBC}.
            HexString = HexString.PadLeft(Length * 2, "0"c)

            Dim ByteArray(Length - 1) As Byte
            Try
                For i As Integer = 0 To ByteArray.Length - 1
                    ByteArray(i) = Convert.ToByte(HexString.Substring(i * 2, 2), 16)
                Next
            Catch ex As Exception
                ' Any pair that is not valid hex ends up here, and the original exception is
                ' dropped.
                Throw New ArgumentException("Invalid Hex String")
            End Try

            Return ByteArray
        End Function

        ''' <summary>Takes a hex string and returns the equivilant UInt16 array</summary>
        ''' <param name="HexString">The hex string.</param>
        Public Function HexStringToUInt16Array(ByVal HexString As String) As UInt16()
            If HexString Is Nothing Then Return Nothing
            If HexString.Length = 0 Then Return New UInt16() {}
            Dim Length As Integer = (HexString.Length + 3) \ 4
            ' Pads on the left to a multiple of 4, e.g. "12345" becomes "00012345", giving
            ' {&H0001, &H2345}. The first element holds the leftmost digits.
            HexString = HexString.PadLeft(Length * 4, "0"c)

            Dim UInt16Array(Length - 1) As UInt16
            Try
                For i As Integer = 0 To UInt16Array.Length - 1
                    UInt16Array(i) = Convert.ToUInt16(HexString.Substring(i * 4, 4), 16)
                Next
            Catch ex As Exception
                Throw New ArgumentException("Invalid Hex String")
            End Try

            Return UInt16Array
        End Function

        ''' <summary>Returns the SQL Server connection string with its connect timeout set to Seconds</summary>
        Public Function SetSqlConnectTimeout(ByVal ConnectionString As String, ByVal Seconds As Int32) As String
            Dim Builder As New System.Data.SqlClient.SqlConnectionStringBuilder(ConnectionString)
            Builder.ConnectTimeout = Seconds
            Return Builder.ConnectionString
        End Function
    End Module
End Namespace
