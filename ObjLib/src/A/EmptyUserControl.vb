' Declares a Friend class in namespace A that has no members.
Imports ObjLib
Namespace Global.A
Friend Class EmptyUserControl

End Class
End Namespace
