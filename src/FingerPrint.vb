Imports System.Security.Cryptography

''' <summary>
''' This machine's identifier, as it goes into a licence request and is checked against a licence:
''' a hash of facts that Windows and Mono can both read, written as hex groups (so it holds no "|").
''' </summary>
Public Class FingerPrint

    Public Shared Function Value() As String
        Dim facts As String = String.Join(";", Environment.MachineName, Environment.ProcessorCount,
                                          Environment.OSVersion.Platform, Environment.Is64BitOperatingSystem)
        Using sha As SHA256 = SHA256.Create()
            Dim hash As Byte() = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(facts))
            Return String.Join("-", Enumerable.Range(0, 4).Select(Function(k) BitConverter.ToString(hash, k * 2, 2).Replace("-", "")))
        End Using
    End Function

End Class
