Option Strict Off
Option Explicit On

''' <summary>The message form behind gFrmMs_Get: the program only hands it the connection.</summary>
Public Class mFrmMs_Get
    Inherits Form

    Public mcnnMate As NpgsqlConnection
End Class
