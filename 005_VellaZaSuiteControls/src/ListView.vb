''' <summary>
''' The list that Comical's comics list is declared as; it adds nothing to the Windows Forms list.
''' </summary>
Public Class ListView
    Inherits System.Windows.Forms.ListView

End Class
