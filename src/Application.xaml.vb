' Declares the application class, which has no members of its own here.
Imports BrateNoUtilities
Imports Microsoft.Win32
Imports CalroDor.DocProMessageOutput
Imports CalroDor.Util

Class Application
End Class
