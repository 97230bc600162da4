Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Drives the program's forms from a test: every form that opens while an action runs is handed,
''' in turn, to the next answer; message boxes are recorded and answered by their buttons.
''' </summary>
Module Ui
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>Runs action; each form that becomes visible meanwhile goes to the next answer.</summary>
    Sub Run(ByVal action As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim visible As New List(Of Form)(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible))
        Dim unexpected As New List(Of String)
        Dim timer As New Timer With {.Interval = 40}
        Dim deadline As Date = Date.Now.AddSeconds(30)
        AddHandler timer.Tick,
            Sub()
                visible.RemoveAll(Function(f) Not f.Visible)
                If Date.Now > deadline Then
                    ' Nothing answered in time: close what is open so that the test ends.
                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToList()
                        unexpected.Add("still open: " & Describe(f))
                        f.Close()
                    Next
                    Return
                End If
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Visible AndAlso f.Enabled AndAlso Not visible.Contains(f) Then
                        visible.Add(f)
                        If pending.Count = 0 Then
                            unexpected.Add(f.GetType().Name & ": " & Describe(f))
                            f.BeginInvoke(New Action(AddressOf f.Close))
                        Else
                            Dim answer As Action(Of Form) = pending.Dequeue()
                            f.BeginInvoke(Sub()
                                              Try
                                                  answer(f)
                                              Catch ex As Exception
                                                  unexpected.Add(Describe(f) & ": " & ex.ToString())
                                                  f.Close()
                                              End Try
                                          End Sub)
                        End If
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Assert.True(unexpected.Count = 0, String.Join(vbLf, unexpected))
        Assert.Empty(pending)
    End Sub

    ''' <summary>Shows form and runs test in it; answers take the forms and message boxes it opens.</summary>
    Sub Shown(ByVal form As Form, ByVal test As Action(Of Form), ByVal ParamArray answers() As Action(Of Form))
        Messages.Clear()
        Run(Sub() form.ShowDialog(), {Check(test)}.Concat(answers).ToArray())
        form.Dispose()
    End Sub

    ''' <summary>An answer that presses the button with this caption, recording a message box's text.</summary>
    Function Press(ByVal caption As String) As Action(Of Form)
        Return Sub(f)
                   Messages.Add(Describe(f))
                   Dim button As Button = Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = caption)
                   Assert.True(button IsNot Nothing, "no button " & caption & " on " & Describe(f))
                   button.PerformClick()
               End Sub
    End Function

    ''' <summary>An answer that runs check on the form and then closes it.</summary>
    Function Check(ByVal test As Action(Of Form)) As Action(Of Form)
        Return Sub(f)
                   Try
                       test(f)
                   Finally
                       f.Close()
                   End Try
               End Sub
    End Function

    Function Describe(ByVal f As Form) As String
        Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(text Is Nothing, f.Text, CStr(text.GetValue(f)))
    End Function

    Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso match(DirectCast(c, T)) Then Return DirectCast(c, T)
            Dim inner As T = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Reads a private or protected field or property of the program's object.</summary>
    Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        Do
            Dim f As FieldInfo = t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            If f IsNot Nothing Then Return f.GetValue(target)
            Dim p As PropertyInfo = t.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            If p IsNot Nothing Then Return p.GetValue(target, Nothing)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>Calls a private or protected method, such as an event handler or OnKeyDown.</summary>
    Function CallMethod(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = target.GetType()
        Do
            Dim m As MethodInfo = t.GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).FirstOrDefault(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
            If m IsNot Nothing Then Return m.Invoke(target, args)
            t = t.BaseType
        Loop
    End Function

    Sub Click(ByVal form As Form, ByVal menuItemName As String)
        DirectCast(Member(form, menuItemName), MenuItem).PerformClick()
    End Sub

    <DllImport("libc")> Private Function dup(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function dup2(ByVal fd As Integer, ByVal fd2 As Integer) As Integer
    End Function

    ''' <summary>Runs action and returns what it wrote to standard error, native code included.</summary>
    Function StdErr(ByVal action As Action) As String
        Dim capture As String = Path.GetTempFileName()
        Dim saved As Integer = dup(2)
        Using file As New FileStream(capture, FileMode.Create)
            dup2(CInt(file.SafeFileHandle.DangerousGetHandle()), 2)
            Try
                action()
            Finally
                dup2(saved, 2)
            End Try
        End Using
        Return IO.File.ReadAllText(capture)
    End Function
End Module
