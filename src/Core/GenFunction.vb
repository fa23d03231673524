Imports System.Globalization
Imports System.IO
Imports System.Configuration
Imports System.Web.Hosting

Namespace Cylaza.Mediware.CAS.Core

    Public Class GenFunction

        'Reads the text in the given format; result stays Date.MinValue when it does not fit'
        Public Sub ConvertToDate(ByVal strDate As String, ByRef dtResult As Date, ByVal strFormat As String)
            Date.TryParseExact(strDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtResult)
        End Sub

        'Appends the message and the exception to the log file named in web.config'
        Public Sub AddToLogFile(ByVal strMessage As String, ByVal ex As Exception, ByVal strSource As String, ByVal strUser As String)
            Dim strPath As String = HostingEnvironment.MapPath(ConfigurationManager.AppSettings("LogFile"))
            Directory.CreateDirectory(Path.GetDirectoryName(strPath))
            File.AppendAllText(strPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strSource & " " & strUser & " " & strMessage & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

    End Class

End Namespace
