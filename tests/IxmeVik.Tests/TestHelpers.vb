' Shared by the IxmeVik tests: the main window as the program runs it (frmUI's default instance),
' and reflection on the program's own private and Friend members.
Public Module TestHelpers

    Public ReadOnly tGlob As Type = GetType(IxmeVik.frmUI).Assembly.GetType("IxmeVik.modGlobals")

    Public Function MainWindow() As IxmeVik.frmUI
        Dim tMy As Type = GetType(IxmeVik.frmUI).Assembly.GetType("IxmeVik.My.MyProject")
        Dim oForms As Object = tMy.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Return CType(oForms.GetType().GetProperty("frmUI").GetValue(oForms), IxmeVik.frmUI)
    End Function

    ' A modGlobals field's value, or the result of a modGlobals method.
    Public Function Glob(ByVal sName As String, ParamArray args() As Object) As Object
        Dim fi As FieldInfo = tGlob.GetField(sName, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        If fi IsNot Nothing Then Return fi.GetValue(Nothing)
        Return tGlob.InvokeMember(sName, BindingFlags.InvokeMethod Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Nothing, args)
    End Function

    ' Calls an instance method (any access) of the object.
    Public Function Run(ByVal obj As Object, ByVal sName As String, ParamArray args() As Object) As Object
        Return obj.GetType().InvokeMember(sName, BindingFlags.InvokeMethod Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, obj, args)
    End Function

    ' Reads a field or property (any access) of the object.
    Public Function Member(ByVal obj As Object, ByVal sName As String) As Object
        Return obj.GetType().InvokeMember(sName, BindingFlags.GetField Or BindingFlags.GetProperty Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, obj, Nothing)
    End Function

    ' Answers every dialog but the main window while the code under test waits on one: the
    ' callback gets each new form (set its controls, its DialogResult, and close it); Nothing
    ' closes it as Cancel. Stop the timer when done.
    Public Function AnswerDialogs(ByVal answer As Action(Of Form), Optional ByVal seen As List(Of String) = Nothing) As Timer
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                     If Not TypeOf f Is IxmeVik.frmUI AndAlso f.Visible AndAlso f.Modal Then
                                         If seen IsNot Nothing Then seen.Add(f.GetType.Name)
                                         If answer IsNot Nothing Then answer(f) Else f.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ' A content folder of its own, the program's ClipDirectory.
    Public Function NewContentDir() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "ixmevik_" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(Path.Combine(sDir, "DisplayLayouts"))
        Glob("glob_ProgramSettings").ClipDirectory = sDir
        Return sDir
    End Function

    ' The engine stand-in behind the main window's engine control.
    Public Function Engine() As mvplay25Engine.Mvplay25Engine
        Return CType(CType(Member(MainWindow(), "mvp"), Axmvplay25Lib.Axmvplay25).GetOcx(), mvplay25Engine.Mvplay25Engine)
    End Function

    ' A clip of one colour made with ffmpeg, 320x180 at 25 fps.
    Public Sub MakeClip(ByVal sPath As String, ByVal sColour As String, ByVal iSeconds As Integer)
        Using p As Process = Process.Start(New ProcessStartInfo("ffmpeg", "-v quiet -f lavfi -i color=c=" & sColour & ":size=320x180:rate=25 -t " & iSeconds & " -pix_fmt yuv420p " & sPath) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

End Module
