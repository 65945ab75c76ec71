Namespace RFID
    ''' <summary>
    ''' Chip families the S00x readers know; CAuto asks the reader to detect the family.
    ''' </summary>
    Public Enum TagType As Byte
        NoTag = 0
        CAuto
        C210
        C218
        C219
        C220
        C240
        C270
        C320
        TagIT
        ISO15693
        EPC
        UID
    End Enum

    Public Enum C240Password As Byte
        Password0 = 0
        Password1 = 1
    End Enum
End Namespace
