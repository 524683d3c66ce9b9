Public Class GradientPanel
    Inherits Panel
End Class
Public Class ImageComboBox
    Inherits ComboBox
End Class
Public Class ImageComboItem
End Class
Public Class ListView
    Inherits System.Windows.Forms.ListView
End Class
