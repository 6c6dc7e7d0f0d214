' Stand-in for ASObject of the outside Fluorine library, which no package registry serves: a
' Hashtable of field name to value, which is all that WebDAVConfig asks of it.
Namespace com.TheSilentGroup.Fluorine
    Public Class ASObject
        Inherits System.Collections.Hashtable
    End Class
End Namespace
