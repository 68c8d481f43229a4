' Declares a class whose code here defines no members.
Option Strict On
Option Explicit On

Public Class RowColEditCount

End Class
