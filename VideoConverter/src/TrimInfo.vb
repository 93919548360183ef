' Carries a set of time spans to trim and whether to merge them.
Namespace VideoConverter
Public Class TrimInfo

    Public IsMerge As Boolean

    Public ItemTimespans As List(Of VideoTimespan)

End Class
End Namespace
