Imports System.Reflection

<Assembly: Xunit.CollectionBehavior(Xunit.CollectionBehavior.CollectionPerAssembly, DisableTestParallelization:=True)>
<Assembly: Xunit.TestCaseOrderer("WavePlay8.Tests.DragLast", "WavePlay8.Tests")>

''' <summary>
''' Runs the test that drags a file last: after a drag, Mono hands the old drag's data to the drops
''' that later presses make, which would move the browsers of the programs that later tests start.
''' </summary>
Public Class DragLast
    Implements Xunit.Sdk.ITestCaseOrderer

    Public Function OrderTestCases(Of T As Xunit.Abstractions.ITestCase)(testCases As IEnumerable(Of T)) As IEnumerable(Of T) Implements Xunit.Sdk.ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(testCase) testCase.TestMethod.Method.Name.Contains("Dragged"))
    End Function
End Class

''' <summary>
''' Runs the program as its own start does (My.MyApplication.Main on a thread of its own) in the
''' HOME that the test command points at a temporary folder, and reaches into it on its thread.
''' </summary>
Module App
    Public Main As Form1
    Public ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/waveplay8"
    Public ReadOnly Music As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/music"
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Closes the running program, writes the given ini files (name, text) and starts it.</summary>
    Public Sub Start(ParamArray inis() As String)
        Close()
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

    ''' <summary>Closes the running window as a user does, and with it the effect windows.</summary>
    Private Sub Close()
        If Main IsNot Nothing AndAlso Main.IsHandleCreated Then
            UI(Sub()
                   Main.Close()
                   For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                       form.Dispose()
                   Next
               End Sub)
        End If
        Main = Nothing
    End Sub

    ''' <summary>Starts the program afresh with no settings.</summary>
    Public Sub Fresh(ParamArray inis() As String)
        Close()
        If Directory.Exists(Home) Then Directory.Delete(Home, True)
        Start(inis)
    End Sub

    ''' <summary>Starts the program afresh in a folder, with ASIO ticked and device 0 chosen.</summary>
    Public Sub Open(folderPath As String, ParamArray inis() As String)
        Fresh({"waveplay.ini", folderPath & vbCrLf & "600" & vbCrLf & "100" & vbCrLf & "1" & vbCrLf & "0"}.Concat(inis).ToArray())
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

    ''' <summary>Runs a program of the machine and waits for it.</summary>
    Public Sub Shell(program As String, arguments As String)
        Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>
    ''' Makes a folder of tone files of 0.6 s (4 s for a name starting "long"), of the types their
    ''' names end in (ffmpeg writes each type, a .dsf is written here), and returns it.
    ''' </summary>
    Public Function Folder(name As String, ParamArray files() As String) As String
        Dim made As String = Path.Combine(Music, name)
        Directory.CreateDirectory(made)
        For Each file As String In files
            Dim target As String = Path.Combine(made, file)
            If target.EndsWith(".dsf") Then
                WriteDsf(target)
            ElseIf file.StartsWith("bad") Then
                System.IO.File.WriteAllText(target, "not a sound")
            Else
                Shell("ffmpeg", "-v error -y -f lavfi -i sine=frequency=440:duration=" & If(file.StartsWith("long"), 4, 0.6) & " " & target)
            End If
        Next
        Return made
    End Function

    ''' <summary>A DSD file of 0.4 s: a square wave of 344 Hz in both channels.</summary>
    Private Sub WriteDsf(target As String)
        Const Blocks As Integer = 35, BlockSize As Integer = 4096
        Using writer As New BinaryWriter(File.Create(target))
            writer.Write(Text.Encoding.ASCII.GetBytes("DSD "))
            writer.Write(28L) : writer.Write(92L + 2 * Blocks * BlockSize) : writer.Write(0L)
            writer.Write(Text.Encoding.ASCII.GetBytes("fmt "))
            writer.Write(52L) : writer.Write(1) : writer.Write(0) : writer.Write(2) : writer.Write(2)
            writer.Write(2822400) : writer.Write(1) : writer.Write(CLng(Blocks) * BlockSize * 8) : writer.Write(BlockSize) : writer.Write(0)
            writer.Write(Text.Encoding.ASCII.GetBytes("data"))
            writer.Write(12L + 2 * Blocks * BlockSize)
            For block As Integer = 1 To 2 * Blocks
                writer.Write(Enumerable.Repeat(CByte(255), BlockSize \ 2).Concat(New Byte(BlockSize \ 2 - 1) {}).ToArray())
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Moves the mouse to an entry of a list (the file list unless named) and does there what
    ''' xdotool is told, as a user does: by default a click. It waits first, so that the press
    ''' does not make a double click with the one before.
    ''' </summary>
    Public Sub Press(index As Integer, Optional list As ListBox = Nothing, Optional mouse As String = "click 1")
        list = If(list, Main.FileListBox1)
        Dim spot As Point = UI(Function() list.PointToScreen(list.GetItemRectangle(index).Location + New Size(5, 5)))
        Shell("xdotool", "mousemove 0 0 sleep 0.6 mousemove " & spot.X & " " & spot.Y & " " & mouse)
    End Sub

    ''' <summary>The loudest sample that the stand-in ASIO device plays in the next 0.3 s.</summary>
    Public Function Loudness() As Single
        Dim speaker As String = Path.Combine(Path.GetTempPath(), "asio-out.raw")
        Dim before As Long = New FileInfo(speaker).Length
        Thread.Sleep(300)
        Dim played As Byte() = File.ReadAllBytes(speaker).Skip(CInt(before)).ToArray()
        Dim samples(played.Length \ 4 - 1) As Single
        Buffer.BlockCopy(played, 0, samples, 0, samples.Length * 4)
        Return If(samples.Length = 0, 0, samples.Max(Function(sample) Math.Abs(sample)))
    End Function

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
