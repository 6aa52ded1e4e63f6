' Stand-in for Google's Cloud Translation basic (v2) service, for tests and tries on this machine.
' It answers GET /...?q=TEXT&target=LANGUAGE[&source=LANGUAGE]&format=text on 127.0.0.1, at the port
' given as its argument, with {"data":{"translations":[{"translatedText":"..."}]}}. Debian's apertium
' translates; the source language is English when the request names none, since this stand-in does
' not detect languages. A language pair that apertium lacks gets an HTTP 400 JSON error.
Imports System.Diagnostics
Imports System.Globalization
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

Module Program

    Sub Main(ByVal Args() As String)
        Dim Listener As New HttpListener()
        Listener.Prefixes.Add("http://127.0.0.1:" & Args(0) & "/")
        Listener.Start()
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Query As Specialized.NameValueCollection = Context.Request.QueryString
            Dim Answer As Object
            Try
                Dim Translated As String = Apertium(If(Query("source"), "en"), Query("target"), Query("q"))
                Answer = New With {.data = New With {.translations = {New With {.translatedText = Translated}}}}
            Catch ex As Exception
                Context.Response.StatusCode = 400
                Answer = New With {.error = New With {.code = 400, .message = ex.Message}}
            End Try
            Dim Body As Byte() = Encoding.UTF8.GetBytes(New JavaScriptSerializer().Serialize(Answer))
            Context.Response.ContentType = "application/json; charset=UTF-8"
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
            Context.Response.Close()
        Loop
    End Sub

    ''' <summary>Runs "apertium -u eng-spa" for "en" and "es", the text on its standard input</summary>
    Private Function Apertium(ByVal Source As String, ByVal Target As String, ByVal Text As String) As String
        Dim Mode As String = New CultureInfo(Source).ThreeLetterISOLanguageName & "-" & New CultureInfo(Target).ThreeLetterISOLanguageName
        Dim Info As New ProcessStartInfo("apertium", "-u " & Mode) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True,
            .RedirectStandardError = True, .StandardOutputEncoding = Encoding.UTF8, .StandardErrorEncoding = Encoding.UTF8}
        Using Translator As Process = Process.Start(Info)
            Dim Input As New IO.StreamWriter(Translator.StandardInput.BaseStream, New UTF8Encoding(False))
            Input.Write(Text)
            Input.Close()
            Dim Output As String = Translator.StandardOutput.ReadToEnd()
            Dim Errors As String = Translator.StandardError.ReadToEnd()
            Translator.WaitForExit()
            If Translator.ExitCode <> 0 Then Throw New ArgumentException(Errors.Trim())
            Return Output
        End Using
    End Function

End Module
