Imports System.Configuration
Imports System.IO


''' <summary>
''' Writes one line per call to a log file named from the construction date and placed under the
''' logPath app setting.
''' </summary>
Public Class Logger
    Private sLogFormat As String
    Private sErrorTime As String
    Private sPathName As String
    Public Sub New(ByVal strNameClass As String)
        Dim sYear As String
        Dim sMonth As String
        Dim sDay As String
        Try
            sPathName = ConfigurationManager.AppSettings("logPath")
            ' The prefix is fixed at construction, so every line from one instance carries that
            ' moment's timestamp, not the time of the write.
            sLogFormat = DateTime.Now.ToShortDateString().ToString() + " " + DateTime.Now.ToLongTimeString().ToString() + " [" + strNameClass + "] "
            sDay = DateTime.Now.Day.ToString()
            sMonth = DateTime.Now.Month.ToString()
            sYear = DateTime.Now.Year.ToString()
            ' Joined without padding or separators; the file name stays fixed for the instance's
            ' lifetime, even past midnight.
            sErrorTime = sDay + sMonth + sYear
        Catch ex As Exception
            Throw New Exception("Error al Iniciailizar Logger")
        End Try

    End Sub


    Public Sub ErrorLog(ByVal sErrMsg As String)
        ' logPath is joined directly to the name, so it needs a trailing separator. Append mode
        ' keeps earlier lines.
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub debug(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[DEBUG] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub errors(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[ERROR] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub info(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[INFO] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub


    Public Sub warn(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[WARN] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub fatal(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[FATAL] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

End Class
