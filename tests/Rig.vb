Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test on one thread, as the program runs on its own: My.Forms' default instances
''' (F1, F21, F2, F41) belong to the thread that made them. A timer on that thread answers the
''' modal boxes a job opens: a message box is noted in Boxes and closed; a file dialog gets the
''' next name in Files and is confirmed; any other dialog gets the next action in Dialogs.
''' The module stand-in is on the other end of $ESP_PORT (stubs/start.sh).
''' </summary>
Module Rig
    Friend Boxes As New List(Of String)
    Friend Files As New Queue(Of String)
    Friend Dialogs As New Queue(Of Action(Of Form))
    ''' <summary>The tests' files. It holds no pictures: Mono's file dialog can deadlock making thumbnails.</summary>
    Friend ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "espprog-tests")).FullName
    ''' <summary>The stand-in's log of StrDSS1 to StrDSS7: the RAM program's load and the rate change.</summary>
    Friend ReadOnly RamLoad As String() = {"MEM_BEGIN size 32, 2 blocks of 16 at 40100000: ok", "MEM_DATA block 0, 16 bytes: ok",
        "MEM_DATA block 1, 16 bytes: ok", "MEM_BEGIN size 16, 1 blocks of 16 at 3FFE8000: ok", "MEM_DATA block 0, 16 bytes: ok",
        "MEM_END flag 0, entry 40100000: ok", "CHANGE_BAUDRATE to 3000000 from 115200: ok"}
    Private Work As New BlockingCollection(Of Action)
    Private Answerer As Windows.Forms.Timer

    ''' <summary>The program's default form instances, as its modules see them.</summary>
    ReadOnly Property Forms As Global.ESP_Prog.My.MyProject.MyForms
        Get
            Return Global.ESP_Prog.My.MyProject.Forms
        End Get
    End Property

    Sub New()
        Dim t As New Thread(AddressOf Serve)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
    End Sub

    Private Sub Serve()
        Answerer = New Windows.Forms.Timer() With {.Interval = 50, .Enabled = True}
        AddHandler Answerer.Tick, AddressOf Answer
        For Each a As Action In Work.GetConsumingEnumerable()
            a()
        Next
    End Sub

    ''' <summary>Runs a test's body on the program's thread and hands back its failure.</summary>
    Sub OnUi(ByVal body As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             Boxes.Clear()
                             body()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal Then Continue For
            Dim kind As String = f.GetType().Name
            If kind = "MessageBoxForm" Then
                ' Mono keeps the message in a private field: every string field is noted.
                Dim text As String = f.Text & ":"
                For Each field In f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                    If field.FieldType Is GetType(String) Then text &= " " & CStr(field.GetValue(f))
                Next
                Boxes.Add(text)
                f.Close()
            ElseIf kind = "DialogForm" Then
                Dim name As String = If(Files.Count > 0, Files.Dequeue(), Nothing)
                Dim controls = f.Controls.Cast(Of Control)()
                For Each c As ComboBox In controls.OfType(Of ComboBox)()
                    If name IsNot Nothing AndAlso c.DropDownStyle = ComboBoxStyle.DropDown Then c.Text = name
                Next
                controls.OfType(Of Button)().First(Function(b) (b.Text = "Cancel") = (name Is Nothing) AndAlso b.Text <> "Help").PerformClick()
            ElseIf Dialogs.Count > 0 Then
                Dialogs.Dequeue()(f)
            End If
        Next
    End Sub

    ''' <summary>The program's main window, loaded as the program loads it; its timer is left to the tests.</summary>
    Function Program(Optional ByVal fresh As Boolean = False, Optional ByVal keepSettings As Boolean = False) As F1
        Dim f As F1 = Forms.F1
        If fresh AndAlso f.Visible Then
            f.Close()
            f = Forms.F1
        End If
        If Not f.Visible Then
            If Not keepSettings Then IO.File.Delete(Application.StartupPath & "/conf.dd")
            M4.SetStart = False
            f.Show()
            f.Timer1.Enabled = False
            f.OFD.InitialDirectory = Folder
            f.SFD.InitialDirectory = Folder
        End If
        Return f
    End Function

    Function OpenPort() As F1
        Dim f As F1 = Program()
        If Not f.SP1.IsOpen Then
            f.ComPort.SelectedItem = Environ("ESP_PORT")
            f.Button1.PerformClick()
        End If
        Ticks(2)
        Return f
    End Function

    ''' <summary>Calls TimerFunct as F1's timer does, with the message loop between calls.</summary>
    Sub Ticks(ByVal n As Integer)
        For i As Integer = 1 To n
            TimerFunct()
            Application.DoEvents()
            Thread.Sleep(3)
        Next
    End Sub

    Sub TickUntil(ByVal done As Func(Of Boolean), Optional ByVal limit As Integer = 20000)
        For i As Integer = 1 To limit
            If done() Then Return
            Ticks(1)
        Next
        Throw New TimeoutException("still in state " & T1Mode & "; boxes: " & String.Join(" / ", Boxes))
    End Sub

    ''' <summary>An image: E9, 1, SPI mode, size and speed, then bytes that hold C0 and DB.</summary>
    Function Image(ByVal length As Integer, Optional ByVal header As Integer = &H20, Optional ByVal mode As Byte = 2) As String
        Dim d(length - 1) As Byte
        For i As Integer = 0 To length - 1 : d(i) = CByte((i * 7 + i \ 256) Mod 256) : Next
        d(0) = &HE9 : d(1) = 1 : d(2) = mode : d(3) = CByte(header)
        Dim name As String = IO.Path.Combine(Folder, "image-" & length & "-" & Hex(header) & "-" & mode & ".bin")
        IO.File.WriteAllBytes(name, d)
        Return name
    End Function

    ''' <summary>Chooses an image as a person does: F1's Open file button and its dialog.</summary>
    Sub Choose(ByVal name As String)
        Files.Enqueue(name)
        Program().Button2.PerformClick()
    End Sub

    ''' <summary>The stand-in's log lines written from here on are read by Logged.</summary>
    Function LogMark() As Integer
        Return ModuleLog().Length
    End Function

    Function ModuleLog() As String()
        Using r As New IO.StreamReader(New IO.FileStream(Environ("ESP_MODULE_LOG"), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Return r.ReadToEnd().Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    Function Logged(ByVal mark As Integer) As String()
        Return ModuleLog().Skip(mark).ToArray()
    End Function

    ''' <summary>Stops (STOP) or resumes (CONT) the stand-in: a module that no longer answers.</summary>
    Sub Standin(ByVal signal As String)
        Process.Start("pkill", "-" & signal & " -f EspModule.exe").WaitForExit()
        ' What it kept while stopped is answered now, before the next test reads the log.
        If signal = "CONT" Then Thread.Sleep(200)
    End Sub

    ''' <summary>Raises an event on a control as Windows Forms does, through its On... method.</summary>
    Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    ''' <summary>A key pressed on a form, as the keyboard gives it with KeyPreview on.</summary>
    Sub Press(ByVal f As Form, ByVal key As Keys)
        Raise(f, "OnKeyPress", New KeyPressEventArgs(ChrW(key)))
    End Sub
End Module
