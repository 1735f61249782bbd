Public Class OperateSet
    Inherits Form
End Class
