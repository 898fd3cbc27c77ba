' Removes the last two entries of a window's system menu at construction, using user32 calls
' declared in the class.
Option Strict Off
Option Explicit On

Public Class CroixSyst
Public Sub New(ByVal hwnd As Integer, ByVal sText As String, ByVal IDMenu As Short)

       
    Dim hmenu As Integer = GetSystemMenu(hwnd, False) '  obtient poignee menu systeme
    Dim Count As Integer = GetMenuItemCount(hmenu)
   
     
    ' The last item goes first, so Count - 2 still points at the old second-to-last item; with 7
    ' items, positions 6 then 5 are removed.
    RemoveMenu(hmenu, Count - 1, MF_REMOVE Or MF_BYPOSITION)
    RemoveMenu(hmenu, Count - 2, MF_REMOVE Or MF_BYPOSITION)

       
    End Sub

    Public Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As Integer) As Integer
    Public Declare Function RemoveMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer

    ' obtient poignee menu systeme

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal bRevert As Boolean) As Integer

    ''' <summary>
    ''' MF_BYPOSITION makes nPosition a zero-based index rather than a command ID.
    ''' </summary>
    Public Const MF_BYPOSITION As Integer = &H400 '  paramètre état menu options
    Public Const MF_REMOVE As Integer = &H1000 '  paramètre état menu options

End Class
