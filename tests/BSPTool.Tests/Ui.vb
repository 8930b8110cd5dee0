Imports System.Reflection
Imports UPLib

' Drives the program's windows as a user does: clicks, and answers to the windows they open.
Module Ui
    Public ReadOnly Data As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Ui).Assembly.Location), "Data")

    ' Runs show; each modal window that it opens gets the next answer. A failed answer closes its window
    ' and is thrown once show returns.
    Public Sub Answer(show As Action, ParamArray answers As Action(Of Form)())
        Dim seen As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        Dim nextAnswer As Integer = 0
        AddHandler timer.Tick,
            Sub()
                Dim shown As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not seen.Contains(f))
                If shown Is Nothing Then Return
                seen.Add(shown)
                nextAnswer += 1
                If nextAnswer = answers.Length Then timer.Dispose()
                Try
                    answers(nextAnswer - 1)(shown)
                Catch ex As Exception
                    failure = ex
                    shown.Close()
                End Try
            End Sub
        timer.Start()
        Try
            show()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ' Types the file's path into the file dialog and presses its Open or Save button
    Public Function ChooseFile(dialog As FileDialog, file As String) As Action(Of Form)
        Return Sub(f)
                   CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = file
                   CType(Field(dialog, "openSaveButton"), Button).PerformClick()
               End Sub
    End Function

    ' Keeps the message box's text and closes it
    Public Function ReadMessage(texts As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   texts.Add(CStr(Field(f, "msgbox_text")))
                   f.Close()
               End Sub
    End Function

    Public Function Field(obj As Object, name As String) As Object
        Dim type As Type = obj.GetType()
        While type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            type = type.BaseType
        End While
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    ' Calls what only the form itself calls: a handler of an event that the test can't raise
    Public Sub Invoke(obj As Object, name As String, ParamArray args As Object())
        obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Sub

    ' The maps that a run writes, in a folder emptied when the run starts
    Private ReadOnly Temp As String = EmptyFolder(IO.Path.Combine(IO.Path.GetTempPath(), "BSPTool.Tests"))

    Private Function EmptyFolder(path As String) As String
        If IO.Directory.Exists(path) Then IO.Directory.Delete(path, True)
        Return IO.Directory.CreateDirectory(path).FullName
    End Function

    Public Function TempMap() As String
        Return IO.Path.Combine(Temp, IO.Path.GetRandomFileName() & ".unr")
    End Function

    ' A copy of a test map, to open, change and save
    Public Function CopyOf(map As String) As String
        Dim file As String = TempMap()
        IO.File.Copy(IO.Path.Combine(Data, map), file)
        Return file
    End Function

    Public Function ReadModel(file As String) As Models.Model
        Return Models.GetModel(Models.FindLevelModel(New Package(file)))
    End Function

    ' The main window, started without settings, with the map opened by its Open map... button
    Public Function MainWindow(map As String) As MainForm
        IO.File.Delete(IO.Path.Combine(Global.BSPTool.My.MyProject.Application.Info.DirectoryPath, "BSPTool.ini"))
        Dim form As New MainForm
        form.Show()
        Answer(AddressOf form.btnOpenMap.PerformClick, ChooseFile(form.OpenDlg, CopyOf(map)))
        Return form
    End Function
End Module
