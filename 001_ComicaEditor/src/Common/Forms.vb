' Shares one main form instance that the other helpers read.
Namespace Common

    Friend Class Forms

#Region " Declarations "

        Friend Shared Main As Global.Comica.Editor.Forms.Main

#End Region

    End Class

End Namespace
