' A stand-in for the DevExpress printing and utility types the Armory reports name (DevExpress is not available here).
Namespace Utils
    Public Structure PointFloat
        Public X As Single
        Public Y As Single
        Public Sub New(ByVal x As Single, ByVal y As Single)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure
End Namespace

Namespace XtraPrinting
    Public Class PaddingInfo
        Public Left, Right, Top, Bottom As Integer
        Public Dpi As Single
        Public Sub New(ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByVal dpi As Single)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom : Me.Dpi = dpi
        End Sub
    End Class

    ''' <summary>
    ''' This stub has only four members; DevExpress's PageInfo has others as well, such as UserName.
    ''' </summary>
    Public Enum PageInfo
        None
        Number
        NumberOfTotal
        DateTime
    End Enum

    Public Enum TextAlignment
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum
End Namespace

Namespace XtraReports
    Public Enum ScriptLanguage
        CSharp
        VisualBasic
        JScript
    End Enum
End Namespace
