Imports System.Reflection
Imports System.Threading

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as its own start does (My.MyApplication.Main on a thread of its own) in the
''' HOME that the test command points at a temporary folder, and reaches into it on its thread.
''' </summary>
Module App
    Public Main As Form1
    Public ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/waveplay8"
    Public ReadOnly Music As String = Path.Combine(Path.GetTempPath(), "waveplay8-music")
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Closes the running program, writes the given ini files (name, text) and starts it.</summary>
    Public Sub Start(ParamArray inis() As String)
        If Main IsNot Nothing Then UI(Sub() Main.Close())
        Main = Nothing
        Directory.CreateDirectory(Home)
        For i As Integer = 0 To inis.Length - 1 Step 2
            File.WriteAllText(Path.Combine(Home, inis(i)), inis(i + 1))
        Next
        Dim program As New Thread(Sub() WavePlay8.My.MyApplication.Main(New String() {})) With {.IsBackground = True}
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        WaitFor(Function() Application.OpenForms.OfType(Of Form1)().Any(Function(form) form.Visible))
        Main = Application.OpenForms.OfType(Of Form1)().First(Function(form) form.Visible)
        WaitFor(Function() Field("kidoflag"))
    End Sub

    ''' <summary>Starts the program afresh with no settings.</summary>
    Public Sub Fresh(ParamArray inis() As String)
        If Main IsNot Nothing Then UI(Sub() Main.Close())
        Main = Nothing
        If Directory.Exists(Home) Then Directory.Delete(Home, True)
        Start(inis)
    End Sub

    Public Function UI(Of T)(work As Func(Of T)) As T
        Return CType(Main.Invoke(work), T)
    End Function

    Public Sub UI(work As Action)
        Main.Invoke(work)
    End Sub

    ''' <summary>Calls a private method of the running Form1 on its thread.</summary>
    Public Function Run(name As String, ParamArray args() As Object) As Object
        Return UI(Function() GetType(Form1).GetMethod(name, Flags).Invoke(Main, args))
    End Function

    ''' <summary>Reads a private field of the running Form1.</summary>
    Public Function Field(name As String) As Object
        Return GetType(Form1).GetField(name, Flags).GetValue(Main)
    End Function

    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If clock.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException()
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Waits for a message box, closes it and returns its text.</summary>
    Public Function Dialog() As String
        Dim box As Form = Nothing
        WaitFor(Function()
                    box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(form) form.GetType().Name = "MessageBoxForm")
                    Return box IsNot Nothing
                End Function)
        Dim text As String = box.GetType().GetField("msgbox_text", Flags).GetValue(box)
        UI(Sub() box.Close())
        Return text
    End Function
End Module
