' Declares an empty public class with no members.
Option Strict Off
Option Explicit On
Public Class ClsCommonDialog
End Class
