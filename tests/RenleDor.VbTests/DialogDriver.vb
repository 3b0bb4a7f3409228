Imports System.IO
Imports System.Reflection

''' <summary>
''' Reaches a form's private members and answers the file dialogs and message boxes it shows, as a
''' user would, from a timer that runs inside their modal loops.
''' </summary>
Friend Module DialogDriver

    Private Function FindField(owner As Object, name As String) As FieldInfo
        Dim t = owner.GetType()
        Do While t IsNot Nothing
            ' A WithEvents field is stored under its name with a leading underscore.
            For Each candidate In {name, "_" & name}
                Dim f = t.GetField(candidate, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                If f IsNot Nothing Then Return f
            Next
            t = t.BaseType
        Loop
        Return Nothing
    End Function

    Function Field(owner As Object, name As String) As Object
        Return FindField(owner, name).GetValue(owner)
    End Function

    Sub Invoke(owner As Object, method As String)
        owner.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(owner, {owner, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs the form's handler. A file dialog gets the given file (or is cancelled when it is
    ''' Nothing), and a message box gets the given button. Returns the message boxes' texts.
    ''' </summary>
    Function Answering(owner As Form, handler As String, file As String, Optional button As String = "OK") As List(Of String)
        Dim texts As New List(Of String)
        ' Mono's file dialogs start in the desktop folder and stop when it is missing.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each name In {"OpenFileDialog1", "SaveFileDialog1"}
                        Dim dialog = Field(owner, name)
                        Dim dialogForm = CType(Field(dialog, "form"), Form)
                        If dialogForm IsNot Nothing AndAlso dialogForm.Visible Then
                            ' Clicked after this tick, so that a box the dialog shows meets the next one.
                            Dim choice = CType(Field(dialog, If(file Is Nothing, "cancelButton", "openSaveButton")), Button)
                            CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = file
                            choice.BeginInvoke(New Action(AddressOf choice.PerformClick))
                        End If
                    Next
                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                        texts.Add(CStr(Field(box, "msgbox_text")))
                        box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                    Next
                End Sub
            timer.Start()
            Invoke(owner, handler)
        End Using
        Return texts
    End Function

End Module
