' Reads a result text file and returns its whole content: for Olivetti, WPOS and RCH the path and
' name come from fields of variabili, and for Ditron they are passed in. Each function opens the
' file and reads it to the end. On any exception it logs the pass through scriviLog.ScriviLogTx,
' waits 300 ms and tries again, so the caller blocks on its thread until a read succeeds.
Imports System.IO

Public Class letturaRisultati

    Public Shared Function leggiRisultatoOlivetti() As String
        scriviLog.ScriviLogTx("leggiRisultatoOlivetti inizio")
        Dim ris As String = ""
        Dim letto As Boolean = False
        Dim counter As Integer = 0
        While (letto = False)
            Try

                ' Path and file name are joined by plain concatenation, so
                ' variabili.olivettiPathRis must end with a directory separator.
                Dim fs As New FileStream(variabili.olivettiPathRis + variabili.olivettiNomeFileRis, FileMode.Open, FileAccess.Read)
                Dim dataIn As New StreamReader(fs)
                ris = dataIn.ReadToEnd()
                dataIn.Dispose()
                dataIn.Close()
                letto = True
            Catch ex As Exception
                ' Any failure to open or read, such as the file not existing yet or being locked
                ' by its writer, is retried after 300 ms; counter only numbers the log lines.
                scriviLog.ScriviLogTx("leggiRisultatoOlivetti dormo giro " & counter)
                counter += 1
                Threading.Thread.Sleep(300)


            End Try

        End While
        scriviLog.ScriviLogTx("leggiRisultatoOlivetti: " + ris)
        Return ris
    End Function


    Public Shared Function leggiRisultatoWPOS() As String
        Dim ris As String = ""
        Dim letto As Boolean = False
        Dim counter As Integer = 0
        While (letto = False)
            Try

                Dim fs As New FileStream(variabili.wposPathRis + variabili.wposFileRis, FileMode.Open, FileAccess.Read)
                Dim dataIn As New StreamReader(fs)
                ris = dataIn.ReadToEnd()
                letto = True
                dataIn.Dispose()
                dataIn.Close()
            Catch ex As Exception
                scriviLog.ScriviLogTx("leggiRisultatoWPOS dormo giro " & counter)
                counter += 1
                Threading.Thread.Sleep(300)

            End Try

        End While
        Return ris
    End Function

    Public Shared Function leggiRisultatoRCH() As String
        Dim ris As String = ""
        Dim letto As Boolean = False
        Dim counter As Integer = 0
        While (letto = False)
            Try

                ' With no FileAccess argument FileStream asks for read/write access, so this open
                ' also needs write permission on the file and keeps retrying where only reading is
                ' allowed.
                Dim fs As New FileStream(variabili.RCHPathRis + variabili.RCHNomeFileRis, FileMode.Open)
                Dim dataIn As New StreamReader(fs)
                ris = dataIn.ReadToEnd()
                dataIn.Dispose()
                dataIn.Close()
                letto = True
            Catch ex As Exception
                scriviLog.ScriviLogTx("leggiRisultatoRCH dormo giro " & counter)
                counter += 1
                Threading.Thread.Sleep(300)

            End Try

        End While
        Return ris
    End Function

    Public Shared Function leggiRisultatoDitron(path As String, filename As String) As String
        Dim ris As String = ""
        Dim letto As Boolean = False
        Dim counter As Integer = 0
        Dim fileexists As Boolean
        ' A missing file is detected up front and yields Nothing instead of entering the loop;
        ' only a file seen to exist here is then read with retries.
        fileexists = File.Exists((FileIO.FileSystem.CombinePath(path, filename)))
        If fileexists = True Then
            While (letto = False)
                Try

                    Dim fs As New FileStream(FileIO.FileSystem.CombinePath(path, filename), FileMode.Open, FileAccess.Read)
                    Dim dataIn As New StreamReader(fs)
                    ris = dataIn.ReadToEnd()
                    dataIn.Dispose()
                    dataIn.Close()
                    letto = True
                Catch ex As Exception
                    scriviLog.ScriviLogTx("leggiRisultatoDitron dormo giro " & counter)
                    counter += 1
                    Threading.Thread.Sleep(300)

                End Try
            End While
            Return ris
        End If
        Return Nothing
    End Function


End Class
