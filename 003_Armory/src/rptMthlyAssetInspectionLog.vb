''' <summary>
''' Declares public class rptMthlyAssetInspectionLog; this body adds no members or behavior.
''' </summary>
Public Class rptMthlyAssetInspectionLog

End Class
