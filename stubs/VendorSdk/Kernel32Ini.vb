' Stand-in for kernel32's GetPrivateProfileString / WritePrivateProfileString, which Mono lacks:
' a managed reader and writer of the same INI files (sections and keys matched without case).
Public Module Kernel32Ini
    ' Calls from several threads (one per hub connection) are serialized, as Windows does.
    Private ReadOnly Blocco As New Object

    Private Function LeggiRighe(ByVal file As String) As List(Of String)
        If Not IO.File.Exists(file) Then Return New List(Of String)
        Return IO.File.ReadAllLines(file).ToList()
    End Function

    ' Index of the key's line inside the section, or -1; inizio/fine bound the section's lines.
    Private Function Trova(ByVal righe As List(Of String), ByVal sezione As String, ByVal chiave As String, ByRef inizio As Integer, ByRef fine As Integer) As Integer
        inizio = -1 : fine = righe.Count
        For i As Integer = 0 To righe.Count - 1
            Dim r As String = righe(i).Trim()
            If r.StartsWith("[") AndAlso r.EndsWith("]") Then
                If inizio >= 0 Then fine = i : Exit For
                If String.Equals(r.Substring(1, r.Length - 2).Trim(), sezione, StringComparison.OrdinalIgnoreCase) Then inizio = i
            End If
        Next
        If inizio < 0 OrElse chiave Is Nothing Then Return -1
        For i As Integer = inizio + 1 To fine - 1
            Dim p As Integer = righe(i).IndexOf("="c)
            If p > 0 AndAlso String.Equals(righe(i).Substring(0, p).Trim(), chiave, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Copies the key's value (or lpDefault) into lpReturnedString and returns its length.</summary>
    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String,
                                            ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim righe As List(Of String)
        SyncLock Blocco
            righe = LeggiRighe(lpFileName)
        End SyncLock
        Dim inizio, fine As Integer
        Dim i As Integer = Trova(righe, lpApplicationName, lpKeyName, inizio, fine)
        Dim valore As String = If(lpDefault, "")
        If i >= 0 Then valore = righe(i).Substring(righe(i).IndexOf("="c) + 1).Trim()
        If valore.Length > 1 AndAlso valore.StartsWith("""") AndAlso valore.EndsWith("""") Then valore = valore.Substring(1, valore.Length - 2)
        If valore.Length > nSize - 1 Then valore = valore.Substring(0, Math.Max(nSize - 1, 0))
        lpReturnedString = valore.PadRight(nSize)
        Return valore.Length
    End Function

    ''' <summary>Sets the key (Nothing value: removes it; Nothing key: removes the section), creating file and section.</summary>
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        SyncLock Blocco
            Return Scrivi(lpApplicationName, lpKeyName, lpString, lpFileName)
        End SyncLock
    End Function

    Private Function Scrivi(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Try
            Dim righe As List(Of String) = LeggiRighe(lpFileName)
            Dim inizio, fine As Integer
            Dim i As Integer = Trova(righe, lpApplicationName, lpKeyName, inizio, fine)
            If lpKeyName Is Nothing Then
                If inizio >= 0 Then righe.RemoveRange(inizio, fine - inizio)
            ElseIf lpString Is Nothing Then
                If i >= 0 Then righe.RemoveAt(i)
            ElseIf i >= 0 Then
                righe(i) = lpKeyName & "=" & lpString
            ElseIf inizio >= 0 Then
                Dim dopo As Integer = fine
                While dopo > inizio + 1 AndAlso righe(dopo - 1).Trim() = "" : dopo -= 1 : End While
                righe.Insert(dopo, lpKeyName & "=" & lpString)
            Else
                righe.Add("[" & lpApplicationName & "]")
                righe.Add(lpKeyName & "=" & lpString)
            End If
            IO.File.WriteAllLines(lpFileName, righe)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
