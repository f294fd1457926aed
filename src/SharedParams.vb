Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Security.Cryptography.RSACryptoServiceProvider
Public Class SharedParams

    Public Shared SignaturePut As String
    Public Shared goBool As Boolean
    Public Shared BatchAssign As Boolean
    Public Shared lstErrors As List(Of String)
    Public Shared lstFiles As List(Of String)
    Public Shared PassW As String
    ''' <summary>
    ''' These three fields are filled by Licensing.CheckL from the decoded licence date.
    ''' </summary>
    Public Shared ExpireDateYear As Integer
    Public Shared ExpireDateMonth As Integer
    Public Shared ExpireDateDay As Integer
    Public Shared nrElementsScanned As Integer
    Public Shared lstCompanies As List(Of String)
    Public Shared Minimal As Boolean
    Public Shared selected As Boolean
    Public Shared DeepScan As Boolean
    Public Shared BatchFolder As String
    Public Shared licReqCloseme As Boolean


    ''' <summary>
    ''' Shifts each character code by 128. Codes below 128 gain 128 and codes above 128 lose 128, so
    ''' "A" (65) becomes 193 and 193 becomes 65 again. Applying WCr twice therefore restores text
    ''' that has no code 128.
    ''' </summary>
    Public Shared Function WCr(ByVal Text As String) As String
        Dim charCode As String
        Dim L As Integer
        For L = 1 To Len(Text)
            If Asc(Mid(Text, L, 1)) < 128 Then
                charCode = Asc(Mid(Text, L, 1)) + 128
            ElseIf Asc(Mid(Text, L, 1)) > 128 Then
                charCode = Asc(Mid(Text, L, 1)) - 128
            End If
            ' The Mid statement overwrites the character in place in Text, which is the ByVal
            ' copy.
            Mid(Text, L, 1) = Chr(CInt(charCode))
        Next
        WCr = Text
    End Function

End Class
