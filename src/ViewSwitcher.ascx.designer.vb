Option Strict On
Option Explicit On

Partial Public Class Site_Mobile
End Class
