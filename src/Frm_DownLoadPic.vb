Public Class Frm_DownLoadPic
    Inherits Form
End Class
