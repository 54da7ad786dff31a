''' <summary>
''' Each function appends one timestamped line to a per-day text file under variabili.percTmp and
''' returns that file's path. ScriviLogTx swallows any exception and then returns Nothing.
''' ScriviLogErrore has no handler, so a failed write reaches its caller.
''' </summary>
Module scriviLog

    Public Function ScriviLogTx(ByVal note As String) As String

        Try

            Dim meseLog As String = CStr(DateAndTime.Month(DateAndTime.Now))
            Dim giornoLog As String = CStr(DateAndTime.Day(DateAndTime.Now))
            ' Month and day are padded to two digits so the name is always year, month, day, for
            ' example month 3 and day 7 end the name in 0307.
            If meseLog.Length = 1 Then meseLog = "0" & meseLog
            If giornoLog.Length = 1 Then giornoLog = "0" & giornoLog
            Dim nomeFileLog As String = CStr(DateAndTime.Year(DateAndTime.Now)) & meseLog & giornoLog

            Dim percorsoFileLog As String = variabili.percTmp & "\LOG" & nomeFileLog & ".txt"

            ' Opening in append mode creates the day's file on the first call and adds to it on
            ' later calls.
            Using swLog = New System.IO.StreamWriter(percorsoFileLog, True, System.Text.Encoding.UTF8)

                Dim d1 = DateAndTime.Now

                Dim milisec = CStr(d1.Millisecond)

                ' These two steps pad milliseconds to three digits: 5 becomes 005 and 42 becomes
                ' 042.
                If milisec.Length = 1 Then milisec = "0" & milisec
                If milisec.Length = 2 Then milisec = "0" & milisec

                ' The LongTime format follows the current culture's time settings, so the time
                ' part can differ between machines.
                swLog.Write(FormatDateTime(d1, DateFormat.LongTime) & "." & milisec & " -> " & vbTab)
                swLog.WriteLine(note)
            End Using

            Return percorsoFileLog

        Catch ex As Exception

        End Try

    End Function

    Public Function ScriviLogErrore(ByVal note As String) As String

        Dim meseLog As String = CStr(DateAndTime.Month(DateAndTime.Now))
        Dim giornoLog As String = CStr(DateAndTime.Day(DateAndTime.Now))
        If meseLog.Length = 1 Then meseLog = "0" & meseLog
        If giornoLog.Length = 1 Then giornoLog = "0" & giornoLog
        Dim nomeFileLog As String = CStr(DateAndTime.Year(DateAndTime.Now)) & meseLog & giornoLog

        ' The same daily naming as ScriviLogTx, but with a LOGERRORE prefix, so errors go to a
        ' separate file.
        Dim percorsoFileLog As String = variabili.percTmp & "\LOGERRORE" & nomeFileLog & ".txt"
        Using swLog = New System.IO.StreamWriter(percorsoFileLog, True, System.Text.Encoding.UTF8)

            Dim d1 = DateAndTime.Now
            Dim milisec = CStr(d1.Millisecond)
            If milisec.Length = 1 Then milisec = "0" & milisec
            If milisec.Length = 2 Then milisec = "0" & milisec
            swLog.Write(FormatDateTime(d1, DateFormat.LongTime) & "." & milisec & " -> " & vbTab)
            swLog.WriteLine(note)
        End Using
        Return percorsoFileLog

    End Function

End Module
