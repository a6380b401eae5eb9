' Stand-in for Visual Basic's GetObject, compiled into MixWButtons only when the build is not on
' Windows: Mono has no running-object table, so the library's GetObject with no path always fails
' with error 429. This one attaches by creating the class whose ProgId fits, such as the MixW
' stand-in's automation class beside the program; when none fits, CreateObject raises error 429.
Module GetObjectStandIn
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        Return CreateObject([Class])
    End Function
End Module
