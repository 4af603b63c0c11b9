Public Class frmAdmin


End Class
