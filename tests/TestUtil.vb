Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Shared helpers: frametimes files, and the viewer form's private members.</summary>
Friend Module TestUtil

    ''' <summary>
    ''' Generated files, logs and the fake bin folder all live under one temp folder that every test
    ''' shares. Test parallelisation is turned off, so tests do not race over it.
    ''' </summary>
    Friend ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "fbv-tests")

    ''' <summary>Writes a frametimes file: a header, then "frame, time" lines.</summary>
    Friend Function WriteBench(ByVal name As String, ByVal times As IEnumerable(Of Double), Optional ByVal header As String = "Frame, Time (ms)") As String
        IO.Directory.CreateDirectory(Dir)
        Dim sb As New Text.StringBuilder()
        ' Passing Nothing as the header writes data lines only.
        If header IsNot Nothing Then sb.AppendLine(header)
        Dim i As Integer = 1
        For Each t As Double In times
            ' Frames are numbered from 1, and the invariant culture keeps a dot decimal separator
            ' whatever the machine's locale.
            sb.AppendLine(i & ", " & t.ToString("0.000", Globalization.CultureInfo.InvariantCulture))
            i += 1
        Next
        Dim path As String = IO.Path.Combine(Dir, name)
        IO.File.WriteAllText(path, sb.ToString())
        Return path
    End Function

    ''' <summary>n frames 10 ms apart, every tenth frame 40 ms long.</summary>
    Friend Function Steady(ByVal n As Integer) As List(Of Double)
        Dim list As New List(Of Double)
        Dim t As Double = 0
        For i As Integer = 0 To n - 1
            list.Add(t)
            ' Every tenth step adds 40 ms instead of 10 ms, so each ten frames span 130 ms.
            t += If(i Mod 10 = 9, 40.0, 10.0)
        Next
        Return list
    End Function

    Friend Function NewForm() As _frm_BenchViewer
        Dim f As New _frm_BenchViewer()
        f.Show()
        ' DoEvents lets the form's load and first paint run before a test starts driving it.
        Application.DoEvents()
        Return f
    End Function

    Friend Function OpenForm(ByVal n As Integer) As _frm_BenchViewer
        Dim f As _frm_BenchViewer = NewForm()
        Call_(f, "xFileOpen", WriteBench("form frametimes.csv", Steady(n)))
        Return f
    End Function

    Friend Function Call_(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' Takes the first method whose name and parameter count both match, so overloads with the
        ' same count are not told apart. An unknown name throws from First.
        Dim m As MethodInfo = o.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(o, args)
    End Function

    Friend Function Field(ByVal o As Object, ByVal name As String) As Object
        ' a WithEvents field is kept as "_" & name behind a property of the field's name
        Dim fi As FieldInfo = o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        If fi Is Nothing Then fi = o.GetType().GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic)
        Return fi.GetValue(o)
    End Function

    Friend Function Chart(ByVal f As _frm_BenchViewer) As CBenchChart
        ' The active chart is the entry of m_chts indexed by m_pCht.
        Return DirectCast(Field(f, "m_chts"), CBenchChart())(CInt(Field(f, "m_pCht")))
    End Function

    Friend Sub Key(ByVal f As _frm_BenchViewer, ByVal k As Keys)
        ' Calls the KeyDown handler directly, so focus and key preview play no part.
        Call_(f, "frm_KeyDown", f, New KeyEventArgs(k))
    End Sub

    ''' <summary>A key typed on ctl as Mono hands it on: PreProcessControlMessage, then the window procedure.</summary>
    Friend Sub TypeKey(ByVal ctl As Control, ByVal k As Keys)
        ' &H100 is WM_KEYDOWN, with the virtual-key code in wParam.
        Dim m As Message = Message.Create(ctl.Handle, &H100, New IntPtr(CInt(k)), IntPtr.Zero)
        If ctl.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then Call_(ctl, "WndProc", m)
    End Sub

    Friend Sub Click(ByVal f As _frm_BenchViewer, ByVal handler As String, ByVal sender As Object)
        Call_(f, handler, sender, EventArgs.Empty)
    End Sub

End Module
