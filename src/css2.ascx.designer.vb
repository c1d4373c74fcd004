Option Strict Off
Option Explicit On

Partial Public MustInherit Class css2

End Class
