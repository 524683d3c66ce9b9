Namespace Forms
Partial Friend Class Main
    Inherits System.Windows.Forms.Form

End Class
End Namespace
