Partial Public Class Alertpage


End Class
