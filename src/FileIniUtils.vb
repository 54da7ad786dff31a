' Reads and writes single INI keys through the Windows private-profile functions, and on a zero
' result can throw an exception whose message depends on whether the file exists.
Imports System.Runtime.InteropServices

Public Module FileIniUtils
    Friend Function IniRead(ByVal Filename As String,
                                         ByVal Section As String, ByVal Key As String, Optional ByVal lpDefault As String = "", Optional ByVal bRaiseError As Boolean = False
                                        ) As String
        Dim nResult As Integer, sTemp As String
        'input length max 255 chars
        sTemp = New String(" "c, 255)
        ' The result counts the characters copied, so a missing key with a non-empty default is
        ' not zero and never raises.
        nResult = GetPrivateProfileString(Section, Key, lpDefault, sTemp, sTemp.Length, Filename)
        If nResult = 0 Then
            If bRaiseError = True Then
                Dim sMsg As String
                If System.IO.File.Exists(Filename) = False Then
                    sMsg = "Impossibile aprire il file INI" & Filename
                Else
                    sMsg = "La sezione o la chiave sono errate oppure l’accesso al file non è consentito"
                End If
                Throw New System.Exception(sMsg)
            End If
        End If
        ' Cutting at the returned count drops the unused padding, and a zero count yields an empty
        ' string.
        Return sTemp.Substring(0, nResult)
    End Function

    Friend Function IniWrite(ByVal Filename As String, ByVal Section As String, ByVal Key As String, ByVal Value As String, Optional ByVal bRaiseError As Boolean = False) As Boolean
        Dim nResult As Integer
        nResult = WritePrivateProfileString(Section, Key, Value, Filename)
        If nResult = 0 And bRaiseError = True Then
            Dim sMsg As String
            If System.IO.File.Exists(Filename) = False Then
                sMsg = "Impossibile aprire il file INI" & Filename
            Else
                sMsg = "Accesso al file non consentito"
            End If
            Throw (New System.Exception(sMsg))
        End If
        ' Any nonzero result from the write counts as success.
        Return IIf(nResult = 0, False, True)
    End Function

End Module

''' <summary>
''' Its constructors only forward the message and inner exception to Exception.
''' </summary>
Public Class IniException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
