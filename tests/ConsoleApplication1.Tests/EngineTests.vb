''' <summary>
''' Runs the built engine as a child process, one session per test. Where a searched move is
''' asserted, INFO fixes the depth after START, so the answer does not depend on its speed probe.
''' </summary>
Public Class EngineTests
    ''' <summary>
    ''' Starts the engine DLL from the test output folder through dotnet, sends every line plus a
    ''' final END, and returns the non-empty output lines with any trailing carriage return removed,
    ''' so Windows line endings still compare equal.
    ''' </summary>
    Private Shared Function Run(ParamArray lines() As String) As String()
        Dim info As New ProcessStartInfo("dotnet", """" & IO.Path.Combine(AppContext.BaseDirectory, "ConsoleApplication1.dll") & """") With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True, .UseShellExecute = False}
        Using engine As Process = Process.Start(info)
            ' The appended END lets the engine stop on its own; a session that sends END earlier
            ' leaves later lines unanswered.
            engine.StandardInput.Write(String.Join(vbLf, lines) & vbLf & "END" & vbLf)
            engine.StandardInput.Close()
            ' Reading all output before waiting keeps a full output pipe from blocking the child
            ' while the test waits for it to exit.
            Dim output As String = engine.StandardOutput.ReadToEnd()
            ' The limit is 120000 ms, two minutes.
            Assert.True(engine.WaitForExit(120000), "the engine did not end")
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd(ChrW(13))).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub AboutPrintsOneIdentityLine()
        Dim answers = Run("ABOUT")
        Assert.Single(answers)
        Assert.Matches("^name="".+"", version="".+"", author="".+"", country="".+""$", answers(0))
    End Sub

    <Fact>
    Public Sub StartAnswersOkAndClearsTheEarlierGame()
        ' The second BEGIN answers 7,7, the centre of a 15 board, so the 20 board from the first
        ' START did not survive.
        Assert.Equal({"OK", "9,9", "OK", "7,7"}, Run("START 20", "BEGIN", "START 15", "BEGIN"))
    End Sub

    <Fact>
    Public Sub RestartClearsTheBoardAndKeepsTheSize()
        Assert.Equal({"OK", "7,7", "OK", "7,7"}, Run("START 15", "BEGIN", "RESTART", "BEGIN"))
    End Sub

    <Theory>
    <InlineData(20, "9,9")>
    <InlineData(15, "7,7")>
    Public Sub BeginOpensAtTheCentre(size As Integer, centre As String)
        Assert.Equal({"OK", centre}, Run("START " & size, "BEGIN"))
    End Sub

    <Fact>
    Public Sub TurnPlacesTheStoneAndAnswersOnAFreeCell()
        ' The answers are OK from START and then the engine's reply to the stone at 9,9.
        Dim answers = Run("START 20", "INFO time_left 500", "TURN 9,9")
        Assert.Equal(2, answers.Length)
        Dim move = answers(1).Split(","c).Select(AddressOf Integer.Parse).ToArray()
        Assert.InRange(move(0), 0, 19)
        Assert.InRange(move(1), 0, 19)
        Assert.NotEqual("9,9", answers(1))
    End Sub

    <Fact>
    Public Sub BoardCompletesItsOwnFourAndBlocksTheOther()
        ' The row at y 5 runs from x 5 to 8 with 4,5 taken, so 9,5 is the only cell that makes
        ' five; the second session swaps the colours, and 9,5 then blocks.
        Assert.Equal({"OK", "9,5"}, Run("START 20", "INFO time_left 500", "BOARD", "5,5,1", "6,5,1", "7,5,1", "8,5,1", "4,5,2", "3,9,2", "12,12,2", "DONE"))
        Assert.Equal({"OK", "9,5"}, Run("START 20", "INFO time_left 500", "BOARD", "5,5,2", "6,5,2", "7,5,2", "8,5,2", "4,5,1", "3,9,1", "12,12,1", "DONE"))
    End Sub

    <Fact>
    Public Sub BoardAndSboardWithNoStonesStillAnswerAMove()
        ' The four answers are OK, one move each for the empty BOARD and the SBOARD with count 0,
        ' and the ABOUT line, which shows the session went on.
        Dim answers = Run("START 20", "INFO time_left 500", "BOARD", "DONE", "SBOARD", "0", "DONE", "ABOUT")
        Assert.Equal(4, answers.Length)
        Assert.Matches("^\d+,\d+$", answers(1))
        Assert.Matches("^\d+,\d+$", answers(2))
        Assert.StartsWith("name=", answers(3))
    End Sub

    <Fact>
    Public Sub BoardPrefersItsOwnFiveToBlocking()
        ' Both rows of four are open at both ends, yet the engine must take 4,5 in its own row
        ' rather than block at y 10.
        Assert.Equal({"OK", "4,5"}, Run("START 20", "INFO time_left 500", "BOARD", "5,10,2", "6,10,2", "7,10,2", "8,10,2", "5,5,1", "6,5,1", "7,5,1", "8,5,1", "DONE"))
    End Sub

    ' Both sides hold four in a row; only the right colours make the engine complete its own row at
    ' y 5 rather than block the other at y 10.
    <Theory>
    <InlineData("8", "[5,10]", "[5,5]", "[6,10]", "skipped", "[6,5]", "[7,10]", "[7,5]", "[8,10]", "[8,5]")>
    <InlineData("9", "[15,15]", "[5,10]", "[5,5]", "[6,10]", "[6,5]", "[7,10]", "[7,5]", "[8,10]", "[8,5]")>
    Public Sub SboardAlternatesColoursEndingWithTheEngines(ParamArray stones() As String)
        ' The data values go straight after SBOARD, so the first one is the count line.
        Dim session = {"START 20", "INFO time_left 500", "SBOARD"}.Concat(stones).Append("DONE").ToArray()
        Assert.Equal({"OK", "4,5"}, Run(session))
    End Sub

    <Fact>
    Public Sub InfoSetsTheSearchDepth()
        Dim position = {"BOARD", "11,7,1", "10,10,2", "12,10,1", "10,7,2", "DONE"}
        ' The same position and time give 10,8 alone and 10,9 once timeout_turn 5000 is added.
        Assert.Equal({"OK", "10,8"}, Run({"START 20", "INFO time_left 500"}.Concat(position).ToArray()))
        Assert.Equal({"OK", "10,9"}, Run({"START 20", "INFO time_left 500", "INFO timeout_turn 5000"}.Concat(position).ToArray()))
    End Sub

    <Fact>
    Public Sub EndEndsTheProgramWithoutAnswer()
        Assert.Equal({"OK"}, Run("START 20", "END", "ABOUT"))
    End Sub

    <Fact>
    Public Sub TurnBeforeStartIsAnError()
        Assert.Equal({"ERROR The game hasn't started yet"}, Run("TURN 3,3"))
    End Sub

    <Fact>
    Public Sub MalformedLinePrintsTheExceptionAndGoesOn()
        Dim answers = Run("START 20", "TURN", "ABOUT")
        ' answers(0) is the OK from START; the TURN without coordinates is answered with the
        ' exception text.
        Assert.StartsWith("System.IndexOutOfRangeException", answers(1))
        Assert.StartsWith("name=", answers.Last())
    End Sub

    <Fact>
    Public Sub TurnOntoAnOccupiedCellIsIgnored()
        ' Only OK and one move come back; the repeated TURN on 9,9 gets no line.
        Assert.Equal(2, Run("START 20", "INFO time_left 500", "TURN 9,9", "TURN 9,9").Length)
    End Sub

    <Fact>
    Public Sub BeginOntoAnOccupiedCentreIsAnError()
        ' The answers are OK, the move after TURN, and then the error for BEGIN on the occupied
        ' centre.
        Dim answers = Run("START 20", "INFO time_left 500", "TURN 9,9", "BEGIN")
        Assert.Equal(3, answers.Length)
        Assert.Equal("ERROR Program Error", answers(2))
    End Sub
End Class
