Imports System.Windows.Forms
Imports System.Reflection

''' <summary>
''' Drives the program's windows in the test process: starts the main form as Global.Main does,
''' pumps its messages, calls its handlers and answers the modal dialogs it opens.
''' </summary>
Public Module Ui

    Public ReadOnly Home As DirectoryInfo = New DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath)).Parent

    ''' <summary>Clears the saved profiles and command lines, then starts the main window.</summary>
    Public Function StartApp(Optional ByVal KeepFiles As Boolean = False) As DBInspector.ConsoleForm
        If Not KeepFiles Then
            For Each Folder As String In New String() {"profiles", "commands", "temp"}
                If Directory.Exists(Path.Combine(Home.FullName, Folder)) Then Directory.Delete(Path.Combine(Home.FullName, Folder), True)
            Next
        End If
        DBInspector.Global.CommandLines = Nothing
        DBInspector.Global.CheckLicense(False, False)
        DBInspector.Global.LoadProfilesFromDisk()
        Dim F As New DBInspector.ConsoleForm
        F.Show()
        Pump(Function() F.ToolBar1.Enabled)
        Return F
    End Function

    ''' <summary>Pumps messages until Done holds, or for the given time.</summary>
    Public Sub Pump(Optional ByVal Done As Func(Of Boolean) = Nothing, Optional ByVal Milliseconds As Integer = 5000)
        Dim Until As Date = Date.Now.AddMilliseconds(Milliseconds)
        Do
            Application.DoEvents()
            If Done IsNot Nothing AndAlso Done() Then Exit Do
            Threading.Thread.Sleep(10)
        Loop While Date.Now < Until
    End Sub

    ''' <summary>Calls a member of the form by name, whatever its access.</summary>
    Public Function Invoke(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        For Each M As MethodInfo In Target.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            If M.Name = Name AndAlso M.GetParameters().Length = Args.Length Then Return M.Invoke(Target, Args)
        Next
        Throw New MissingMethodException(Name)
    End Function

    Public Function GetProperty(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Target, Nothing)
    End Function

    Public Sub SetProperty(ByVal Target As Object, ByVal Name As String, ByVal Value As Object)
        Target.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(Target, Value, Nothing)
    End Sub

    ''' <summary>Answers a file dialog: types the path into its file name box and clicks Open.</summary>
    Public Function ChooseFile(ByVal Dialog As Form, ByVal FilePath As String) As Boolean
        Dim Box As Control = All(Dialog).Last(Function(C) C.GetType() Is GetType(ComboBox))
        Box.Text = FilePath
        Return ClickButton(Dialog, "Open")
    End Function

    Public Function All(ByVal Parent As Control) As List(Of Control)
        Dim Found As New List(Of Control)
        For Each C As Control In Parent.Controls
            Found.Add(C)
            Found.AddRange(All(C))
        Next
        Return Found
    End Function

    Public Function GetField(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Target)
    End Function

    ''' <summary>
    ''' Runs Act while every modal dialog it opens is answered: Answer gets the dialog until it
    ''' returns True; without one, the dialog's OK or Yes button is clicked. Returns the dialogs'
    ''' captions in order.
    ''' </summary>
    Public Function Dialogs(ByVal Act As Action, Optional ByVal Answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim Captions As New List(Of String)
        Dim Seen As New List(Of Form)
        Dim Answered As New List(Of Form)
        Dim Tmr As New Timer With {.Interval = 50}
        AddHandler Tmr.Tick, Sub()
                                 For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If F.Modal AndAlso F.Visible AndAlso Not Answered.Contains(F) Then
                                         If Not Seen.Contains(F) Then
                                             Seen.Add(F)
                                             Captions.Add(F.Text)
                                         End If
                                         If If(Answer Is Nothing, ClickButton(F, "OK") OrElse ClickButton(F, "Yes"), Answer(F)) Then Answered.Add(F)
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        Try
            Act()
        Finally
            Tmr.Stop()
            Tmr.Dispose()
        End Try
        Return Captions
    End Function

    ''' <summary>
    ''' Clicks the enabled button whose caption is Caption (ignoring the access-key ampersand), once
    ''' the answering timer's tick is over, so that a dialog the click opens is answered too.
    ''' </summary>
    Public Function ClickButton(ByVal Parent As Control, ByVal Caption As String) As Boolean
        For Each C As Control In Parent.Controls
            If TypeOf C Is Button AndAlso C.Enabled AndAlso C.Text.Replace("&", "") = Caption Then
                C.BeginInvoke(New Action(AddressOf DirectCast(C, Button).PerformClick))
                Return True
            End If
            If ClickButton(C, Caption) Then Return True
        Next
        Return False
    End Function

    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return DirectCast(Parent.Controls.Find(Name, True)(0), T)
    End Function

End Module
