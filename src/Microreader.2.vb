Partial Public Class Microreader
    Inherits System.Windows.Forms.Form

End Class
