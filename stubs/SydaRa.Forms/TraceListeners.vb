' Stand-in for the maker's UI library (not part of this program): SydaRa.IO.Trace.BaseTraceListener, FileTraceListener, HTMLTraceListener.
Namespace SydaRa.IO.Trace

    ''' <summary>
    ''' A trace listener writing to a log file that is started over at creation and whenever it
    ''' would grow beyond MaximumSize bytes. The file always ends with Footer() and is flushed after
    ''' every write.
    ''' </summary>
    Public MustInherit Class BaseTraceListener
        Inherits System.Diagnostics.TraceListener

        Private Shared ReadOnly FileEncoding As New System.Text.UTF8Encoding(False)
        Private ReadOnly Stream As System.IO.FileStream
        Private ReadOnly MaximumSize As Integer
        Protected ReadOnly Title As String

        Protected Sub New(ByVal Path As String, ByVal Title As String, ByVal MaximumSize As Integer)
            Me.Title = Title
            Me.MaximumSize = MaximumSize
            Stream = New System.IO.FileStream(Path, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)
            Append("")
        End Sub

        ''' <summary>The text the file starts with.</summary>
        Protected MustOverride Function Header() As String

        ''' <summary>The text kept at the end of the file.</summary>
        Protected Overridable Function Footer() As String
            Return ""
        End Function

        ''' <summary>Adds text in front of the footer.</summary>
        Protected Sub Append(ByVal Text As String)
            Dim Bytes As Byte() = FileEncoding.GetBytes(Text)
            Dim FooterBytes As Byte() = FileEncoding.GetBytes(Footer())
            SyncLock Stream
                Dim Length As Long = Math.Max(0, Stream.Length - FooterBytes.Length)
                If Length = 0 OrElse (MaximumSize > 0 AndAlso Length + Bytes.Length + FooterBytes.Length > MaximumSize) Then
                    Stream.SetLength(0)
                    Dim HeaderBytes As Byte() = FileEncoding.GetBytes(Header())
                    Stream.Write(HeaderBytes, 0, HeaderBytes.Length)
                Else
                    Stream.SetLength(Length)
                End If
                Stream.Seek(0, System.IO.SeekOrigin.End)
                Stream.Write(Bytes, 0, Bytes.Length)
                Stream.Write(FooterBytes, 0, FooterBytes.Length)
                Stream.Flush()
            End SyncLock
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Stream.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A plain-text log: the title line, then one line per message ("category: message").</summary>
    Public Class FileTraceListener
        Inherits BaseTraceListener

        Public Sub New(ByVal Path As String, ByVal Title As String, ByVal MaximumSize As Integer)
            MyBase.New(Path, Title, MaximumSize)
        End Sub

        Protected Overrides Function Header() As String
            Return Title & Environment.NewLine
        End Function

        Public Overrides Sub Write(ByVal Message As String)
            Append(Message)
        End Sub

        Public Overrides Sub WriteLine(ByVal Message As String)
            Append(Message & Environment.NewLine)
        End Sub
    End Class

    ''' <summary>An HTML log: the title as heading, then one div per message; "error" is red.</summary>
    Public Class HTMLTraceListener
        Inherits BaseTraceListener

        Public Sub New(ByVal Path As String, ByVal MaximumSize As Integer, ByVal Title As String)
            MyBase.New(Path, Title, MaximumSize)
        End Sub

        Protected Overrides Function Header() As String
            Dim T As String = Encode(Title)
            Return "<!DOCTYPE html>" & Environment.NewLine & _
                "<html><head><meta charset=""utf-8""><title>" & T & "</title>" & _
                "<style>div{white-space:pre-wrap;font-family:monospace} .error{color:red}</style></head>" & Environment.NewLine & _
                "<body><h1>" & T & "</h1>" & Environment.NewLine
        End Function

        Protected Overrides Function Footer() As String
            Return "</body></html>" & Environment.NewLine
        End Function

        Public Overrides Sub Write(ByVal Message As String)
            Append(Encode(Message))
        End Sub

        Public Overrides Sub WriteLine(ByVal Message As String)
            Append("<div>" & Encode(Message) & "</div>" & Environment.NewLine)
        End Sub

        Public Overrides Sub WriteLine(ByVal Message As String, ByVal Category As String)
            If String.IsNullOrEmpty(Category) Then
                WriteLine(Message)
            Else
                Dim C As String = Encode(Category)
                Append("<div class=""" & C & """>" & C & ": " & Encode(Message) & "</div>" & Environment.NewLine)
            End If
        End Sub

        Private Shared Function Encode(ByVal Text As String) As String
            Return System.Net.WebUtility.HtmlEncode(Text)
        End Function
    End Class

End Namespace
