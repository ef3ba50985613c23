' Reads and writes whole text files in the system default encoding, and formats times and the
' current moment as zero-padded strings. DatePrint supplies the timestamp that starts the default
' file names.
Imports System.IO

Module OtherFunctions
    Public Function LoadFile(ByVal FileName As String) As String
        Dim fs As StreamReader = New StreamReader(FileName, System.Text.Encoding.Default)
        LoadFile = fs.ReadToEnd()
        fs.Close()
    End Function

    Public Sub SaveFile(ByVal FileName As String, ByVal WriteData As String)
        ' FileMode.Create truncates an existing file, so the written text replaces it entirely.
        Dim fs As FileStream = New FileStream(FileName, FileMode.Create, FileAccess.Write)
        Dim sw As StreamWriter = New StreamWriter(fs, System.Text.Encoding.Default)
        sw.Write(WriteData)
        sw.Close()
        fs.Close()
    End Sub

    Public Function FormatTimeString(ByVal TheHours As Byte, ByVal TheMinutes As Byte) As String
        Dim TempStr(2) As String
        ' Pads each part to two digits, so 7 and 5 give 07:05.
        If TheHours < 10 Then
            TempStr(1) = "0" & TheHours
        Else : TempStr(1) = TheHours
        End If

        If TheMinutes < 10 Then
            TempStr(2) = "0" & TheMinutes
        Else : TempStr(2) = TheMinutes
        End If

        FormatTimeString = TempStr(1) & ":" & TempStr(2)
    End Function

    ''' <summary>
    ''' Builds year, month and day, then a hyphen, then hour and minute, with every part after the
    ''' year padded to two digits. For example, 9 h 5 min ends in -0905.
    ''' </summary>
    Public Function DatePrint() As String
        Dim datum(5) As String

        'Get Date
        datum(1) = Date.Today.Year
        datum(2) = Date.Today.Month
        datum(3) = Date.Today.Day
        datum(4) = Date.Now.Hour
        datum(5) = Date.Now.Minute

        'Date Correction
        If datum(2) < 10 Then datum(2) = "0" & datum(2)
        If datum(3) < 10 Then datum(3) = "0" & datum(3)
        If datum(4) < 10 Then datum(4) = "0" & datum(4)
        If datum(5) < 10 Then datum(5) = "0" & datum(5)

        'Result
        DatePrint = datum(1) & datum(2) & datum(3) & "-" & datum(4) & datum(5)
    End Function
End Module
