Imports System.Reflection

''' <summary>
''' Raises a control's own event handlers the way a user's input would, and resets the program's
''' registry key so that each test starts as a first run.
''' </summary>
Module Ui
    Public Const AgentKey As String = "Software\Soltato\MyPC Remote\MyPC Relay Type\MyPC Remote Agent"

    Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {args})
    End Sub

    ''' <summary>Runs the action inside the form's message loop, as a user's input would.</summary>
    Sub Later(ByVal form As Object, ByVal action As MethodInvoker)
        CType(form, Control).BeginInvoke(action)
    End Sub

    Sub FirstRun()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Soltato", False)
        ProgramID = Environment.MachineName
        RelayServerIP = ""
        ProgramAutoStart = True
        ProgramAutoAccept = True
    End Sub

    Function Agent(ByVal name As String) As Object
        Return Registry.CurrentUser.OpenSubKey(AgentKey).GetValue(name)
    End Function
End Module
