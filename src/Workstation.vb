''' <summary>
''' One entry of wrkstnarray. Nothing reads a member of it, so it has none.
''' </summary>
Public Class Workstation
End Class
