Public Class InPW
    Inherits Form
End Class
