Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Runs the built ES Master (its own Main, with its folder and ESMaster.exe.config) in an
''' application domain of the test process, so the tests can work its window and dialogs through
''' an EsmAgent living in that domain. Dispose exits it (File > Exit) and unloads the domain; the host's folder stays.
''' </summary>
Public Class EsmDomain
    Implements IDisposable

    Public ReadOnly Agent As EsmAgent
    Private ReadOnly m_Domain As AppDomain
    Private ReadOnly m_Thread As Thread

    ''' <summary>
    ''' Starts ES Master from the host's folder. Its command line is the test process's, so the
    ''' port that /PORT would give (Host.Port) is set before it starts.
    ''' </summary>
    Public Sub New(Host As EsmHost, Optional givePort As Boolean = True)
        Dim cfg As String = Path.Combine(Host.Folder, "ESMaster.exe.config")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Host.Folder, "appdata"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Host.Folder, "appdata"))

        Dim setup As New AppDomainSetup()
        setup.ApplicationBase = Host.Folder
        setup.ConfigurationFile = cfg
        m_Domain = AppDomain.CreateDomain("ESMaster", Nothing, setup)
        Agent = CType(m_Domain.CreateInstanceFromAndUnwrap(GetType(EsmAgent).Assembly.Location, GetType(EsmAgent).FullName), EsmAgent)
        Dim exe As String = Path.Combine(Host.Folder, "ESMaster.exe")
        If givePort Then Agent.SetPort(exe, Host.Port)
        m_Thread = New Thread(Sub()
                                  Try
                                      m_Domain.ExecuteAssembly(exe)
                                  Catch
                                  End Try
                              End Sub)
        m_Thread.SetApartmentState(ApartmentState.STA)
        m_Thread.IsBackground = True
        m_Thread.Start()
        Agent.WaitForm("frmMain")
    End Sub

    ''' <summary>True when ES Master's Main has returned (within the time given).</summary>
    Public Function WaitExit(timeoutMs As Integer) As Boolean
        Return m_Thread.Join(timeoutMs)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If m_Thread.IsAlive Then
                Agent.Click("frmMain", "mnuExit")
                m_Thread.Join(10000)
            End If
            AppDomain.Unload(m_Domain)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' Works ES Master's forms from inside its domain: finds an open form by its class name and runs
''' each step on the form's own thread, the way a user's click would.
''' </summary>
Public Class EsmAgent
    Inherits MarshalByRefObject

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Private Shared Function FindForm(name As String) As Form
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = name Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Waits until a form of that class is open (and shown, for dialogs).</summary>
    Public Sub WaitForm(name As String, Optional timeoutMs As Integer = 30000)
        Dim limit As DateTime = DateTime.Now.AddMilliseconds(timeoutMs)
        Do Until DateTime.Now > limit
            Dim f As Form = FindForm(name)
            If f IsNot Nothing AndAlso f.IsHandleCreated Then
                Thread.Sleep(300)
                Exit Sub
            End If
            Thread.Sleep(100)
        Loop
        Throw New TimeoutException(name & " did not open")
    End Sub

    Public Function IsOpen(name As String) As Boolean
        Return FindForm(name) IsNot Nothing
    End Function

    ''' <summary>Waits until no form of that class is open.</summary>
    Public Sub WaitClosed(name As String, Optional timeoutMs As Integer = 30000)
        Dim limit As DateTime = DateTime.Now.AddMilliseconds(timeoutMs)
        Do While FindForm(name) IsNot Nothing
            If DateTime.Now > limit Then Throw New TimeoutException(name & " did not close")
            Thread.Sleep(100)
        Loop
    End Sub

    Private Shared Function Member(target As Object, name As String) As Object
        Dim t As Type = target.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target, Nothing)
            Dim fi As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then Return fi.GetValue(target)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>Runs a step on the form's thread; without waiting when it opens a modal dialog.</summary>
    Private Shared Sub OnForm(form As String, wait As Boolean, action As Action(Of Form))
        Dim f As Form = FindForm(form)
        If f Is Nothing Then Throw New InvalidOperationException(form & " is not open")
        If wait Then
            f.Invoke(action, f)
        Else
            f.BeginInvoke(action, f)
            Thread.Sleep(300)
        End If
    End Sub

    ''' <summary>Clicks a button or menu item of an open form (does not wait for what it opens).</summary>
    Public Sub Click(form As String, control As String)
        OnForm(form, False, Sub(f) Member(f, control).PerformClick())
    End Sub

    Public Sub SetText(form As String, control As String, text As String)
        OnForm(form, True, Sub(f) Member(f, control).Text = text)
    End Sub

    Public Sub SetChecked(form As String, control As String, value As Boolean)
        OnForm(form, True, Sub(f) Member(f, control).Checked = value)
    End Sub

    Public Function GetText(form As String, control As String) As String
        Dim text As String = Nothing
        OnForm(form, True, Sub(f) text = CStr(Member(f, control).Text))
        Return text
    End Function

    ''' <summary>Calls a method of an open form on its thread (e.g. a menu handler's helper).</summary>
    Public Sub CallMethod(form As String, method As String, ParamArray args As Object())
        OnForm(form, False, Sub(f) f.GetType().GetMethod(method, Flags).Invoke(f, args))
    End Sub

    ''' <summary>Node texts of a form's tree view, each indented by two spaces per level.</summary>
    Public Function TreeText(form As String, control As String) As String
        Dim lines As New List(Of String)
        Dim walk As Action(Of TreeNodeCollection, Integer) = Nothing
        walk = Sub(nodes, level)
                   For Each n As TreeNode In nodes
                       lines.Add(New String(" "c, level * 2) & n.Text)
                       walk(n.Nodes, level + 1)
                   Next
               End Sub
        OnForm(form, True, Sub(f) walk(CType(Member(f, control), TreeView).Nodes, 0))
        Return String.Join(vbLf, lines)
    End Function

    ''' <summary>
    ''' Edits the label of a tree node given by its index path: starts the edit (BeforeLabelEdit
    ''' may refuse it), then ends it with the new text (AfterLabelEdit).
    ''' </summary>
    Public Sub EditTreeLabel(form As String, control As String, label As String, ParamArray path As Integer())
        OnForm(form, True, Sub(f)
                               Dim tv As TreeView = CType(Member(f, control), TreeView)
                               Dim n As TreeNode = tv.Nodes(path(0))
                               For i As Integer = 1 To path.Length - 1
                                   n = n.Nodes(path(i))
                               Next
                               n.BeginEdit()
                               If Not n.IsEditing Then Exit Sub
                               f.GetType().GetMethod("TreeView1_AfterLabelEdit", Flags).Invoke(f, {tv, New NodeLabelEditEventArgs(n, label)})
                               If n.IsEditing Then n.EndEdit(True)
                           End Sub)
    End Sub

    ''' <summary>Sets the port ES Master takes from /PORT (mduCommon.m_PortNo), before it starts.</summary>
    Public Sub SetPort(exe As String, port As Integer)
        Assembly.LoadFrom(exe).GetType("ESMaster.mduCommon").GetField("m_PortNo", Flags).SetValue(Nothing, port)
    End Sub

End Class
