''' <summary>
''' Five-in-a-row engine that reads text commands on standard input and answers on standard output,
''' playing colour 1 against colour 2 on a shared bordered board. Main applies each command. An
''' opponent move or a loaded position leads to AIcalc, which asks AIpolicyfunc for up to three
''' candidate cells, scored from line patterns found by searchdir, searchdir2 and isalive. If
''' several candidates survive, abp runs an alpha-beta search that places and removes trial stones
''' on that same board and scores positions with AIvaluefunc. The choice travels through outputx and
''' outputy to moveAt, which places and prints it. START must come first, because it allocates the
''' board.
''' </summary>
Module Module1
    ''' <summary>
    ''' Cells hold 0 for empty, 1 for this engine, 2 for the opponent and -1 for the border, indexed
    ''' (x, y) from 0 to boardsize+1.
    ''' </summary>
    Dim board(,) As Integer
    ''' <summary>
    ''' Playable side length. start overwrites it, and RESTART and BEGIN reuse whatever value it
    ''' last held. The direction scans and the scoring loops in AIpolicyfunc, AIvaluefunc and AIOrig
    ''' run from 1 to this value, so it must match the size the board was allocated with.
    ''' </summary>
    Dim boardsize As Integer = 20
    ''' <summary>
    ''' Set only by start and never cleared, so after the first START or RESTART every later move
    ''' passes the check in moveAt. BOARD and SBOARD do not consult it. Sent before START, they
    ''' index a board that was never allocated, and the resulting exception is printed by Main's
    ''' Catch.
    ''' </summary>
    Dim isstarted As Boolean = False
    ''' <summary>
    ''' Move chosen by AIcalc or abp, in 1-based board coordinates.
    ''' </summary>
    Dim outputx As Integer
    Dim outputy As Integer
    Dim isfirststep As Boolean = True
    ''' <summary>
    ''' Search depth for abp. abp also treats depth = inidepth as the root call, so this value marks
    ''' the root.
    ''' </summary>
    Dim inidepth As Integer = 12
    ''' <summary>
    ''' Holds the last time_left figure in milliseconds. It is read only inside the INFO handler
    ''' that sets it, right after the assignment.
    ''' </summary>
    Dim timeleft As Integer
    ''' <summary>
    ''' Band counts from the last AIvaluefunc call, indexes 1 to 4; index 0 is never set.
    ''' </summary>
    Dim mpoint(4) As Integer
    ''' <summary>
    ''' Per-band cell counts for scoreboard(2), which always holds colour 2's potential, while
    ''' mpoint counts scoreboard(1) for colour 1. ReDim in AIvaluefunc zeroes both at the start of
    ''' each count.
    ''' </summary>
    Dim opoint(4) As Integer

    ''' <summary>
    ''' Command loop. Each line is split on spaces and dispatched on its first word, ignoring case.
    ''' Any exception, such as a missing argument or a non-numeric coordinate, is printed in full
    ''' and the loop waits for the next line.
    ''' </summary>
    Sub Main()
        Dim orders() As String
        ' Each pass handles one command line. BOARD and SBOARD read their own extra lines inside
        ' the same pass, so the position block is consumed before the next command is parsed.
        While (True)
            Try
                Dim line As String = Console.ReadLine()
                ' A closed input stream ends the process at once, the same as END, without any
                ' reply.
                If line Is Nothing Then End
                ' Fields are separated by single spaces. Two spaces in a row yield an empty field,
                ' which usually makes a later index or number conversion fail and lands in the
                ' Catch below.
                orders = line.Split(" ")
                Select Case orders(0).ToUpper()
                    Case "START"
                        ' The size argument arrives as text and is converted on the call to start.
                        ' A missing or non-numeric size throws before OK is printed and before the
                        ' speed test runs.
                        Dim timetook As Integer
                        ' start answers OK before the timing test runs. The depth drops from 12 to
                        ' 10 when 100000 loop steps take more than 10 ms.
                        start(orders(1))
                        timetook = speedtest()
                        If (timetook > 10) Then
                            inidepth = 10
                        End If
                    ' Reallocates and clears the board with the last boardsize and prints OK
                    ' through start. The speed test is not rerun, so inidepth keeps whatever value
                    ' START or INFO left.
                    Case "RESTART"
                        start(boardsize)
                    Case "TURN"
                        ' A coordinate pair without a comma leaves itemp with one element, so
                        ' itemp(1) throws and the Catch prints it. No stone is placed in that
                        ' case.
                        Dim itemp() As String = orders(1).Split(",")
                        ' Protocol coordinates are 0-based and the board is 1-based. String +
                        ' Integer converts the string to a number, so "7,9" becomes cell (8,10).
                        moveAt(itemp(0) + 1, itemp(1) + 1, False)
                    Case "BEGIN"
                        ' boardsize / 2 is floating division, converted to Integer on the call
                        ' with ties rounded to even. 20 gives 10 (output "9,9"); 15 gives 7.5,
                        ' which rounds to 8 (output "7,7").
                        moveAt(boardsize / 2, boardsize / 2, True)
                    Case "BOARD"
                        ' Position lines are read straight from the console here, one field list
                        ' per line, so they never pass through the command dispatch above.
                        Dim itemp() As String = Console.ReadLine().Split(",")
                        ' Stones are laid over the current board without clearing it; only START
                        ' and RESTART clear it. The third field is stored as given. Lines are read
                        ' until one whose first field is DONE.
                        Do While itemp(0).ToUpper() <> "DONE"
                            ' The indices and the stored colour are converted from text on
                            ' assignment. A line with fewer than three fields throws, which ends
                            ' the block early; the remaining position lines are then read as
                            ' commands.
                            board(itemp(0) + 1, itemp(1) + 1) = itemp(2)
                            itemp = Console.ReadLine().Split(",")
                        Loop
                        ' AIcalc always chooses a move for colour 1 and prints it through moveAt,
                        ' so every completed BOARD block is answered with a move.
                        AIcalc()
                    Case "INFO"
                        ' Keys are compared exactly and in lower case. Any other INFO key is read
                        ' and ignored, and so is a time_left or timeout_turn that arrives in
                        ' different case.
                        If orders(1) = "time_left" Then
                            ' The text value is converted to Integer on assignment. A non-numeric
                            ' value throws here, leaving inidepth unchanged.
                            timeleft = orders(2)
                            ' time_left is in milliseconds. Example: 20000 falls in the 7500 to
                            ' 30000 band and sets depth 8. Values of 90000 or more leave the depth
                            ' as it is, and no branch here raises it.
                            If timeleft < 90000 And timeleft >= 30000 Then
                                inidepth = 10
                            ElseIf timeleft < 30000 And timeleft >= 7500 Then
                                inidepth = 8
                            ElseIf timeleft < 7500 And timeleft >= 2500 Then
                                inidepth = 6
                            ElseIf timeleft < 2500 And timeleft >= 1000 Then
                                inidepth = 2
                            ElseIf timeleft < 1000 Then
                                inidepth = 1
                            End If
                        ElseIf orders(1) = "timeout_turn" Then
                            ' A per-move limit under 20000 ms sets depth 10. This can also raise a
                            ' depth that time_left has lowered.
                            If CInt(orders(2)) < 20000 Then
                                inidepth = 10
                            End If
                        End If

                    ' Position loader with its own format. A stone count comes first, then lines
                    ' holding bracketed coordinates, ended by DONE. The engine then replies with a
                    ' move, as BOARD does.
                    Case "SBOARD"
                        Dim size As Integer
                        Dim turn As Integer = 1
                        Dim order As String

                        ' The count line is converted to Integer on assignment. A non-numeric
                        ' count throws before any stone is read, and the lines that follow are
                        ' then read as commands.
                        size = Console.ReadLine()
                        ' The first line is the stone count. Colours alternate from the starting
                        ' colour, which is chosen so the last listed stone is always colour 1.
                        ' With 4 stones the sequence is 2,1,2,1; with 3 it is 1,2,1.
                        If size Mod 2 = 0 Then
                            turn = 2
                        End If
                        order = Console.ReadLine()
                        ' The whole line is compared after upper-casing, so "done" ends the block
                        ' but "DONE " with a trailing space does not.
                        Do While order.ToUpper() <> "DONE"
                            If order.Contains("[") Then
                                ' Takes the text between the first "[" and the first "]", so
                                ' "[3,4]" gives cell (4,5). Lines without "[" are skipped and do
                                ' not switch colour.
                                Dim itemp() As String = order.Substring(order.IndexOf("[") + 1, order.IndexOf("]") - order.IndexOf("[") - 1).Split(",")
                                board(itemp(0) + 1, itemp(1) + 1) = turn
                                ' -turn + 3 swaps 1 and 2.
                                turn = -turn + 3
                            End If
                            ' Every line, with or without brackets, advances the loop. Only
                            ' bracketed lines place a stone.
                            order = Console.ReadLine()
                        Loop
                        ' As with BOARD, stones are laid over the existing board without clearing
                        ' it, and the engine replies as colour 1.
                        AIcalc()
                    ' Prints a fixed identification line in the key="value" form. Nothing on the
                    ' board or in the search settings changes.
                    Case "ABOUT"
                        Console.Out.WriteLine("name=""Ignitor"", version=""2016 1.0"", author=""Sample Author"", country=""Korea""")
                    ' Stops the process immediately, with no reply and no cleanup of the board.
                    Case "END"
                        End
                End Select
            Catch ex As Exception
                ' The full exception text goes to standard output, the same stream that carries
                ' protocol replies. The loop then continues with the next line.
                Console.Out.WriteLine(ex.ToString())
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Speed probe that returns elapsed milliseconds. The time stamps combine only the minute,
    ''' second and millisecond within the current hour. The loop results are not used; only the time
    ''' taken matters.
    ''' </summary>
    Function speedtest()
        Dim b, a, c, d, e, f As Integer
        ' Each stamp reads Now three times and combines minute, second and millisecond. If the
        ' hour rolls over between the two stamps, a is smaller than b and the result is negative,
        ' which START's test treats as fast, keeping depth 12.
        b = Now.Millisecond + Now.Second * 1000 + Now.Minute * 60000
        ' f starts at 2, so 2*f-1 is at least 3, and d is at least 1 because of the +1. Neither
        ' the Mod nor the division by d can divide by zero.
        For f = 2 To 100000
            c = (f * 4 + 7) Mod (2 * f - 1)
            d = CInt(f * 3 / 7) Mod 77 + 1
            ' / is floating division, and the result is converted back to Integer when assigned to
            ' e, so each pass also includes a conversion.
            e = (7 * c) / d
        Next
        a = Now.Millisecond + Now.Second * 1000 + Now.Minute * 60000
        Return a - b

    End Function
    ''' <summary>
    ''' ReDim zero-fills the array, so this also clears any previous game. Valid cells run from 1 to
    ''' size. Row and column 0 and size+1 hold -1 as a border, which stops every direction scan
    ''' inside the array. Example: size 20 gives indices 0 to 21.
    ''' </summary>
    Sub start(ByVal size As Integer)
        isstarted = True
        boardsize = size
        ReDim board(size + 1, size + 1)
        ' Writes the border on all four sides in one loop. With size 20 it sets rows and columns 0
        ' and 21 for indices 0 to 20, and the corner (21,21) is handled after the loop.
        For i = 0 To size
            board(0, i) = -1
            board(size + 1, i) = -1
            board(i, 0) = -1
            board(i, size + 1) = -1
        Next
        ' The loop stops at size, so the far corner needs its own assignment.
        board(size + 1, size + 1) = -1
        ' Both START and RESTART reply through this line. START runs its speed test only after OK
        ' has been sent.
        Console.Out.WriteLine("OK")
    End Sub

    ''' <summary>
    ''' Writes any value to the cell with no range check, occupancy check or output, unlike moveAt.
    ''' It also clears isfirststep.
    ''' </summary>
    Sub setboard(ByVal x As Integer, ByVal y As Integer, ByVal c As Integer)
        board(x, y) = c
        isfirststep = False
    End Sub

    ''' <summary>
    ''' x and y are 1-based board coordinates. myturn True places colour 1 for this engine and
    ''' prints the move. False places colour 2 for the opponent and triggers the engine's reply.
    ''' </summary>
    Sub moveAt(ByVal x As Integer, ByVal y As Integer, ByVal myturn As Boolean)
        ' isfirststep is cleared even when the move is then rejected by either check below.
        isfirststep = False
        If Not isstarted Then
            Console.Out.WriteLine("ERROR The game hasn't started yet")
            Exit Sub
        End If
        ' An occupied target is ignored. For an opponent move that means no stone is placed and no
        ' reply is sent.
        If board(x, y) > 0 Then
            If myturn Then
                Console.Out.WriteLine("ERROR Program Error")
            End If
            Exit Sub
        End If
        If myturn Then
            board(x, y) = 1
            ' With the engine's stone placed, AIpolicyfunc(False) scores the board with colour 1
            ' as the point side. When it keeps only one or two candidates, its top cell is copied
            ' into outputx and outputy. With three it leaves them as they were. The printed reply
            ' below uses x and y, not these fields.
            Dim temp(,) As Integer = AIpolicyfunc(False)
            If temp(1, 0) = -1 Then
                outputx = temp(0, 1)
                outputy = temp(0, 2)
            ElseIf temp(2, 0) = -1 Then
                outputx = temp(0, 1)
                outputy = temp(0, 2)
            Else
            End If
            ' Converts back to the 0-based coordinates the protocol uses.
            Console.Out.WriteLine((x - 1) & "," & (y - 1))
            Exit Sub
        End If
        ' An opponent stone always triggers an immediate reply, so each accepted TURN produces
        ' exactly one engine move.
        board(x, y) = 2
        AIcalc()
    End Sub
    ''' <summary>
    ''' Picks the engine's move and plays it. When AIpolicyfunc keeps only one candidate (rows 1 and
    ''' 2 both -1), the search is skipped; otherwise alpha-beta decides. Either way the move arrives
    ''' through outputx and outputy.
    ''' </summary>
    Sub AIcalc()
        Dim temp(,) As Integer
        temp = AIpolicyfunc(True)
        ' AIpolicyfunc(True) is the same call abp makes at its root with ismax True on the same
        ' board. The list tested here is therefore the list the search starts from.
        If temp(1, 0) = -1 And temp(2, 0) = -1 Then
            outputx = temp(0, 1)
            outputy = temp(0, 2)
        ElseIf temp(2, 0) = -1 Then
            AIabp()
        Else
            AIabp()
        End If
        ' At the root abp writes outputx and outputy for its first candidate, because every value
        ' abp returns lies within -1000 to 1000 and so beats the starting alpha of -10000. A
        ' better later candidate overwrites them.
        moveAt(outputx, outputy, True)
    End Sub
    ''' <summary>
    ''' Scores every empty cell with the same line-pattern ladders as AIpolicyfunc, fixed to colour
    ''' 2 as the point side and colour 1 as the other. It adds both boards per cell and picks the
    ''' highest total, choosing among equal totals at random. The result goes to outputx and outputy
    ''' and nothing is printed.
    ''' </summary>
    Sub AIOrig()
        Dim scoreboard(2, boardsize, boardsize) As Integer
        ' A new Random is built on each call with its default time-based seed, so equal totals can
        ' resolve to different cells on different calls.
        Dim rand As New Random()
        Dim turn As Integer = 2
        Dim enemy As Integer = 1
        Dim alived As Boolean = False
        Dim ealived As Boolean = False

        For mx = 1 To boardsize
            For my = 1 To boardsize
                alived = False
                ealived = False
                ' Occupied cells get -1 on colour 2's board and take no further scoring.
                If Not board(mx, my) = 0 Or mx = 0 Or mx = boardsize + 1 Or my = 0 Or my = boardsize + 1 Then
                    scoreboard(turn, mx, my) = -1
                    Continue For
                End If
                Dim point(7) As Integer
                Dim point2(7) As Integer
                Dim epoint(7) As Integer
                Dim epoint2(7) As Integer
                For i = 0 To 7
                    point(i) = searchdir(mx, my, turn, i)
                    point2(i) = searchdir2(mx, my, turn, i)
                    epoint(i) = searchdir(mx, my, enemy, i)
                    epoint2(i) = searchdir2(mx, my, enemy, i)
                Next
                ' Lines are handled as direction pairs i and i+4, covering vertical, two diagonals
                ' and horizontal, as in AIpolicyfunc. alived and ealived are reset per cell, so
                ' the second-line bonuses count lines through the same cell.
                For i = 0 To 3
                    If point(i) + point(i + 4) >= 4 Then
                        scoreboard(turn, mx, my) += 10000
                    ElseIf point(i) = point2(i) And point(i + 4) = point2(i + 4) Then
                        Select Case point(i) + point(4 + i) - 1
                            Case 0
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 15
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 3
                                End If
                            Case 1
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    If Not isalive(mx, my, point(i) + 1, i) And Not isalive(mx, my, point(i + 4) + 1, i + 4) Then
                                        scoreboard(turn, mx, my) -= 90
                                    End If
                                    scoreboard(turn, mx, my) += 100
                                    If Not alived Then
                                        alived = True
                                    Else
                                        scoreboard(turn, mx, my) += 100
                                    End If
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 10
                                End If
                            Case 2
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 1000
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 100
                                    If Not alived Then
                                        alived = True
                                    Else
                                        scoreboard(turn, mx, my) += 100
                                    End If
                                End If
                        End Select
                    ElseIf point(i) < point2(i) And point(i + 4) = point2(i + 4) Then
                        Dim sum As Integer = point2(i) + point2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 2
                            End If
                        ElseIf sum = 2 Then
                            ' A gapped pattern with two stones and both far ends open earns 80
                            ' here, compared with 100 in AIpolicyfunc. The second-line bonus is
                            ' still 100.
                            If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 80
                                If Not alived Then
                                    alived = True
                                Else
                                    scoreboard(turn, mx, my) += 100
                                End If
                            ElseIf isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 10
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(turn, mx, my) += 100
                            If Not alived Then
                                alived = True
                            Else
                                scoreboard(turn, mx, my) += 100
                            End If
                        End If
                    ElseIf point(i) = point2(i) And point(i + 4) < point2(i + 4) Then
                        Dim sum As Integer = point2(i) + point2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, point2(i), i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf isalive(mx, my, point2(i), i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 2
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, point2(i), i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 80
                                If Not alived Then
                                    alived = True
                                Else
                                    scoreboard(turn, mx, my) += 100
                                End If
                            ElseIf isalive(mx, my, point2(i), i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 10
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(turn, mx, my) += 100
                            If Not alived Then
                                alived = True
                            Else
                                scoreboard(turn, mx, my) += 100
                            End If
                        End If
                    ElseIf point(i) < point2(i) And point(i + 4) < point2(i + 4) Then
                        Dim maxlevel As Integer
                        If point2(i) - point(i) >= point2(i + 4) - point(i + 4) Then
                            maxlevel = point2(i) - point(i)
                        Else
                            maxlevel = point2(i + 4) - point(i + 4)
                        End If
                        If point2(i + 4) + point2(i) - maxlevel >= 3 Then
                            scoreboard(turn, mx, my) += 800
                        ElseIf point(i) = 0 And point(i + 4) = 0 Then
                            If point2(i) = 3 And point2(i + 4) = 3 Then
                                scoreboard(turn, mx, my) += 800
                            ElseIf point2(i) = 3 Or point2(i + 4) = 3 Then
                                scoreboard(turn, mx, my) += 80
                            ElseIf point2(i) = 1 And point2(i + 4) = 1 Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf point2(i) = 2 And point2(i + 4) = 2 Then
                                If isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 80
                                Else
                                    scoreboard(turn, mx, my) += 8
                                End If
                            Else
                                If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 80
                                ElseIf Not isalive(mx, my, point2(i) + 1, i) And Not isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 8
                                Else
                                    Dim maxnumber As Integer
                                    If point2(i) = 2 Then
                                        maxnumber = i
                                    Else
                                        maxnumber = i + 4
                                    End If
                                    If isalive(mx, my, point2(maxnumber) + 1, maxnumber) Then
                                        scoreboard(turn, mx, my) += 80
                                    Else
                                        scoreboard(turn, mx, my) += 8
                                    End If
                                End If
                            End If
                        ElseIf (point2(i) = 1 And point2(i + 4) = 2 Or point2(i) = 2 And point2(i + 4) = 1) And Not isalive(mx, my, point2(i) + 1, i) And Not isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                            scoreboard(turn, mx, my) += 8
                        Else
                            scoreboard(turn, mx, my) += 80
                        End If
                    End If
                    ' Five for colour 1 is worth 12000 here against 10000 for colour 2, so
                    ' completing colour 1's five outranks completing colour 2's.
                    If epoint(i) + epoint(i + 4) >= 4 Then
                        scoreboard(enemy, mx, my) += 12000
                    ElseIf epoint(i) = epoint2(i) And epoint(i + 4) = epoint2(i + 4) Then
                        Select Case epoint(i) + epoint(4 + i) - 1
                            Case 0
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 18
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 4
                                End If
                            Case 1
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                    If Not ealived Then
                                        ealived = True
                                    Else
                                        scoreboard(enemy, mx, my) += 120
                                    End If
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 12
                                End If
                            Case 2
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 1200
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                    If Not ealived Then
                                        ealived = True
                                    Else
                                        scoreboard(enemy, mx, my) += 120
                                    End If
                                End If
                        End Select
                    ElseIf epoint(i) < epoint2(i) And epoint(i + 4) = epoint2(i + 4) Then
                        Dim sum As Integer = epoint2(i) + epoint2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 4
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 120
                                If Not ealived Then
                                    ealived = True
                                Else
                                    scoreboard(enemy, mx, my) += 120
                                End If
                            ElseIf isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(enemy, mx, my) += 120
                            If Not ealived Then
                                ealived = True
                            Else
                                scoreboard(enemy, mx, my) += 120
                            End If
                        End If
                    ElseIf epoint(i) = epoint2(i) And epoint(i + 4) < epoint2(i + 4) Then
                        Dim sum As Integer = epoint2(i) + epoint2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, epoint2(i), i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf isalive(mx, my, epoint2(i), i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 4
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, epoint2(i), i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 120
                                If Not ealived Then
                                    ealived = True
                                Else
                                    scoreboard(enemy, mx, my) += 120
                                End If
                            ElseIf isalive(mx, my, epoint2(i), i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(enemy, mx, my) += 120
                            If Not ealived Then
                                ealived = True
                            Else
                                scoreboard(enemy, mx, my) += 120
                            End If
                        End If
                    ElseIf epoint(i) < epoint2(i) And epoint(i + 4) < epoint2(i + 4) Then
                        If point(i) + point(i + 4) >= 2 Then
                            scoreboard(enemy, mx, my) += 1200
                        ElseIf epoint(i) = 0 And epoint(i + 4) = 0 Then
                            If epoint2(i) = 3 And epoint2(i + 4) = 3 Then
                                scoreboard(enemy, mx, my) += 1200
                            ElseIf epoint2(i) = 3 Or epoint2(i + 4) = 3 Then
                                scoreboard(enemy, mx, my) += 120
                            ElseIf epoint2(i) = 1 And epoint2(i + 4) = 1 Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf epoint2(i) = 2 And epoint2(i + 4) = 2 Then
                                If isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                Else
                                    scoreboard(enemy, mx, my) += 12
                                End If
                            Else
                                If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                ElseIf Not isalive(mx, my, epoint2(i) + 1, i) And Not isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 12
                                Else
                                    Dim maxnumber As Integer
                                    If epoint2(i) = 2 Then
                                        maxnumber = i
                                    Else
                                        maxnumber = i + 4
                                    End If
                                    If isalive(mx, my, epoint2(maxnumber) + 1, maxnumber) Then
                                        scoreboard(enemy, mx, my) += 120
                                    Else
                                        scoreboard(enemy, mx, my) += 12
                                    End If
                                End If
                            End If
                        ElseIf (epoint2(i) = 1 And epoint2(i + 4) = 2 Or epoint2(i) = 2 And epoint2(i + 4) = 1) And Not isalive(mx, my, epoint2(i) + 1, i) And Not isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                            scoreboard(enemy, mx, my) += 12
                        Else
                            scoreboard(enemy, mx, my) += 120
                        End If
                    End If
                Next
            Next
        Next
        ' Parallel lists of tied x and y values, indexes 1 to 225. Index 0 is never used, and an x
        ' of 0 marks the end because valid x values start at 1.
        Dim max_list(225), max_list2(225) As Integer
        Dim max As Integer = -1
        For mx = 1 To boardsize
            For my = 1 To boardsize
                ' max starts at -1. Occupied cells total -1, so they tie with the start value and
                ' are appended until a real score replaces the list.
                If scoreboard(2, mx, my) + scoreboard(1, mx, my) > max Then
                    max = scoreboard(2, mx, my) + scoreboard(1, mx, my)
                    ' A new maximum replaces both lists with fresh zero-filled arrays, so only
                    ' ties at the current best remain.
                    max_list = Nothing
                    max_list2 = Nothing
                    max_list = New Integer(225) {}
                    max_list2 = New Integer(225) {}

                    max_list(1) = mx
                    max_list2(1) = my
                ElseIf scoreboard(2, mx, my) + scoreboard(1, mx, my) = max Then
                    For i = 1 To 225
                        If max_list(i) = 0 Then
                            max_list(i) = mx
                            max_list2(i) = my
                            Exit For
                        End If
                    Next
                End If
            Next
        Next
        Dim tiecount As Integer
        ' Finds the first empty slot and steps back one, giving the number of ties. If all 225
        ' slots are full, the loop ends with tiecount at 226.
        For tiecount = 1 To 225
            If max_list(tiecount) = 0 Then
                tiecount = tiecount - 1
                Exit For
            End If
        Next
        Dim FX, FY As Integer
        If tiecount = 1 Then
            FX = max_list(1)
            FY = max_list2(1)
        ElseIf tiecount > 1 Then
            ' Random.Next(n) returns 0 to n-1. With three tied cells, Next(2) gives 0 or 1, so
            ' pick is 1 or 2.
            Dim pick As Integer = rand.Next(tiecount - 1) + 1
            FX = max_list(pick)
            FY = max_list2(pick)
        End If
        ' With no ties recorded, FX and FY keep their default 0.
        outputx = FX
        outputy = FY
    End Sub
    ''' <summary>
    ''' Counts consecutive stones of colour num going outward from the cell in one direction, up to
    ''' 5; the cell itself is not counted. Directions: 0 (y-1), 1 (x+1,y-1), 2 (x+1), 3 (x+1,y+1), 4
    ''' (y+1), 5 (x-1,y+1), 6 (x-1), 7 (x-1,y-1). Direction d and d+4 are opposite. The -1 border
    ''' never equals num, so the scan stops before it leaves the array. Any other direction returns
    ''' Nothing, which reads as 0.
    ''' </summary>
    Function searchdir(ByVal px As Integer, ByVal py As Integer, ByVal num As Integer, ByVal direction As Integer)
        ' With the -1 border, a scan from a valid cell stays within the array. A run that reaches
        ' the edge is stopped by the border value before the index passes boardsize+1.
        Dim count As Integer = 0
        Select Case direction
            Case 0
                For i = 1 To 5
                    If board(px, py - i) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 1
                For i = 1 To 5
                    If board(px + i, py - i) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 2
                For i = 1 To 5
                    If board(px + i, py) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 3
                For i = 1 To 5
                    If board(px + i, py + i) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 4
                For i = 1 To 5
                    If board(px, py + i) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 5
                For i = 1 To 5
                    If board(px - i, py + i) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 6
                For i = 1 To 5
                    If board(px - i, py) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case 7
                For i = 1 To 5
                    If board(px - i, py - i) = num Then
                        count += 1
                    Else
                        Exit For
                    End If
                Next
            Case Else
                Return Nothing
        End Select
        Return count
    End Function
    ''' <summary>
    ''' Like searchdir, but steps over one empty cell. It stops at the other colour (-num+3 swaps 1
    ''' and 2), at the border, or at a second empty cell. Example along direction 2 with cells own,
    ''' empty, own, own, other: searchdir gives 1 and this gives 3. The early return of 0 covers a
    ''' cell that sits against the border in that direction.
    ''' </summary>
    Function searchdir2(ByVal px As Integer, ByVal py As Integer, ByVal num As Integer, ByVal direction As Integer)
        Dim count As Integer = 0
        ' alive records that the one allowed empty cell has been crossed, and a second empty cell
        ' ends the scan. Example: own, empty, empty gives 1, the same as searchdir, so point and
        ' point2 differ only when stones lie beyond a single gap.
        Dim alive As Boolean = False
        Select Case direction
            Case 0
                If py = 1 Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px, py - i) = num Then
                        count += 1
                    ElseIf board(px, py - i) = -num + 3 Or board(px, py - i) = -1 Then
                        Exit For
                    ElseIf board(px, py - i) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px, py - i) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 1
                ' Diagonal directions return 0 when the cell is on either of the two edges the
                ' step would cross. Example: direction 1 from x = boardsize or y = 1 gives 0
                ' without reading the board.
                If px = boardsize Or py = 1 Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px + i, py - i) = num Then
                        count += 1
                    ElseIf board(px + i, py - i) = -num + 3 Or board(px + i, py - i) = -1 Then
                        Exit For
                    ElseIf board(px + i, py - i) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px + i, py - i) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 2
                If px = boardsize Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px + i, py) = num Then
                        count += 1
                    ElseIf board(px + i, py) = -num + 3 Or board(px + i, py) = -1 Then
                        Exit For
                    ElseIf board(px + i, py) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px + i, py) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 3
                If px = boardsize Or py = boardsize Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px + i, py + i) = num Then
                        count += 1
                    ElseIf board(px + i, py + i) = -num + 3 Or board(px + i, py + i) = -1 Then
                        Exit For
                    ElseIf board(px + i, py + i) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px + i, py + i) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 4
                If py = boardsize Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px, py + i) = num Then
                        count += 1
                    ElseIf board(px, py + i) = -num + 3 Or board(px, py + i) = -1 Then
                        Exit For
                    ElseIf board(px, py + i) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px, py + i) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 5
                If px = 1 Or py = boardsize Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px - i, py + i) = num Then
                        count += 1
                    ElseIf board(px - i, py + i) = -num + 3 Or board(px - i, py + i) = -1 Then
                        Exit For
                    ElseIf board(px - i, py + i) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px - i, py + i) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 6
                If px = 1 Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px - i, py) = num Then
                        count += 1
                    ElseIf board(px - i, py) = -num + 3 Or board(px - i, py) = -1 Then
                        Exit For
                    ElseIf board(px - i, py) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px - i, py) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case 7
                If px = 1 Or py = 1 Then
                    Return 0
                End If
                For i = 1 To 5
                    If board(px - i, py - i) = num Then
                        count += 1
                    ElseIf board(px - i, py - i) = -num + 3 Or board(px - i, py - i) = -1 Then
                        Exit For
                    ElseIf board(px - i, py - i) = 0 And Not alive Then
                        alive = True
                    ElseIf board(px - i, py - i) = 0 And alive Then
                        Exit For
                    End If
                Next
            Case Else
                Return Nothing
        End Select
        Return count
    End Function
    ''' <summary>
    ''' True when the cell search+1 steps away in the given direction is empty. Callers pass a run
    ''' length, so search = k tests the cell right after k stones. Border cells hold -1 and count as
    ''' closed. An unknown direction gives False.
    ''' </summary>
    Function isalive(ByVal x As Integer, ByVal y As Integer, ByVal search As Integer, ByVal direction As Integer) As Boolean
        ' After the increment, search is the distance to the tested cell. A caller passing 3 in
        ' direction 2 reads x+4. Passing point2+1 for a gapped side therefore tests the cell after
        ' the stones plus the one gap.
        search += 1
        Select Case direction
            Case 0
                If board(x, y - search) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 1
                If board(x + search, y - search) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 2
                If board(x + search, y) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 3
                If board(x + search, y + search) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 4
                If board(x, y + search) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 5
                If board(x - search, y + search) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 6
                If board(x - search, y) = 0 Then
                    Return True
                Else
                    Return False
                End If
            Case 7
                If board(x - search, y - search) = 0 Then
                    Return True
                Else
                    Return False
                End If
        End Select
        ' Reached only for directions outside 0 to 7, because every listed case returns.
        Return False
    End Function
    ''' <summary>
    ''' Alpha-beta search over the candidates from AIpolicyfunc, at most three per node. The board
    ''' parameter is an array, so it refers to the same object the caller passed. AIabp passes the
    ''' module board, which AIvaluefunc and AIpolicyfunc also read, so stones placed here are seen
    ''' by the scoring below. Returns a score from -1000 to 1000, where higher is better for colour
    ''' 1. With depth 12 and three children per node the tree can reach 3^12 = 531441 leaves, and
    ''' every node runs a full-board evaluation.
    ''' </summary>
    Function abp(ByVal board(,) As Integer, ByVal depth As Integer, ByVal alpha As Integer, ByVal beta As Integer, ByVal ismax As Boolean) As Integer
        ' Each node evaluates with the side that is about to move. A max node scores with colour 1
        ' to move and a min node with colour 2.
        Dim value As Integer

        ' CInt(True) is -1 and CInt(False) is 0. AIvaluefunc treats any nonzero value as True, so
        ' ismax True scores the position with colour 1 to move.
        value = AIvaluefunc(CInt(ismax))
        '#If stop condition
        If depth = 0 Or Math.Abs(value) > 1000 Then
            If value >= 1000 Then
                ' depth equal to inidepth marks the root call, and only there is the move written
                ' out. A decisive position at the root takes the top-scored cell without
                ' searching.
                If depth = inidepth Then
                    Dim temp2(,) As Integer = AIpolicyfunc(ismax)
                    outputx = temp2(0, 1)
                    outputy = temp2(0, 2)
                End If
                Return 1000
            ElseIf value <= -1000 Then
                If depth = inidepth Then
                    Dim temp3(,) As Integer = AIpolicyfunc(ismax)
                    outputx = temp3(0, 1)
                    outputy = temp3(0, 2)
                End If
                Return -1000
            Else
                Return value
            End If
        End If
        '#end

        '#main part
        Dim temp(,) As Integer = AIpolicyfunc(ismax)
        Dim val As Integer
        ' Rows come in descending score order. A -1 in column 0 marks a slot that AIpolicyfunc
        ' dropped or never filled, so the loop stops at the first one.
        For i = 0 To 2
            If temp(i, 0) = -1 Then
                Exit For
            End If
            If ismax Then
                ' Colour 1 moves on max levels and colour 2 on min levels, matching the stones
                ' moveAt places for each side.
                board(temp(i, 1), temp(i, 2)) = 1
            Else
                board(temp(i, 1), temp(i, 2)) = 2
            End If

            ' alpha and beta are passed ByVal, so narrowing inside the child stays local, and only
            ' the returned value changes this level's bounds.
            val = abp(board, depth - 1, alpha, beta, Not (ismax))
            ' The stone must be removed before the next candidate is tried. Every level shares one
            ' array, so a leftover stone would skew sibling evaluations and stay on the live
            ' board.
            board(temp(i, 1), temp(i, 2)) = 0


            If ismax Then
                If val > alpha Then
                    alpha = val
                    If depth = inidepth Then
                        outputx = temp(i, 1)
                        outputy = temp(i, 2)
                    End If
                End If
                ' Once alpha reaches beta, the min level above already holds a line at least this
                ' good for it, so the remaining candidates cannot change the result.
                If alpha >= beta Then
                    Exit For
                End If
            Else
                ' Mirror of the max case: beta only falls, and the same cutoff applies.
                If val < beta Then
                    beta = val
                    If depth = inidepth Then
                        outputx = temp(i, 1)
                        outputy = temp(i, 2)
                    End If
                End If
                If alpha >= beta Then
                    Exit For
                End If
            End If
        Next
        ' Max levels return alpha and min levels return beta. If no candidate exists, the loop
        ' does nothing and the incoming bound is returned unchanged.
        If ismax Then
            Return alpha
        End If
        Return beta
    End Function
    ''' <summary>
    ''' Searches from the current position with colour 1 to move. The result is left in outputx and
    ''' outputy; the return value is not used.
    ''' </summary>
    Sub AIabp()
        ' The window -10000 to 10000 is wider than any value abp returns, so the first root
        ' candidate always raises alpha and sets the output move.
        abp(board, inidepth, -10000, 10000, True)
    End Sub
    ''' <summary>
    ''' Returns the x of the cell dis+1+pp steps from x, using searchdir's direction numbers.
    ''' Directions 1 to 3 step right, 5 to 7 step left, and 0, 4 and other values keep x. A result
    ''' outside 1 to boardsize becomes 0. Example on 20 cells: x 18, dir 2, dis 1, pp 0 gives 20,
    ''' while x 19 gives 0.
    ''' </summary>
    Function getdirx(ByVal x As Integer, ByVal dir As Integer, ByVal dis As Integer, ByVal pp As Integer)
        If dir >= 1 And dir <= 3 Then
            If x + dis + 1 + pp <= boardsize Then
                Return x + dis + 1 + pp
            Else
                Return 0
            End If
        ElseIf dir >= 5 And dir <= 7 Then
            If x - dis - 1 - pp >= 1 Then
                Return x - dis - 1 - pp
            Else
                Return 0
            End If
        Else
            Return x
        End If
    End Function
    ''' <summary>
    ''' Companion for y. Directions 3 to 5 increase y, 2 and 6 keep it, and 0, 1, 7 and any other
    ''' value decrease it. The upper limit tested here is the literal 20, so for y 19, dir 4, dis 0,
    ''' pp 0 the result is 0. A result below 1 also becomes 0.
    ''' </summary>
    Function getdiry(ByVal y As Integer, ByVal dir As Integer, ByVal dis As Integer, ByVal pp As Integer)
        If dir >= 3 And dir <= 5 Then
            If y + dis + 1 + pp <= 20 Then
                Return y + dis + 1 + pp
            Else
                Return 0
            End If
        ElseIf dir = 2 Or dir = 6 Then
            Return y
        Else
            If y - dis - 1 - pp >= 1 Then
                Return y - dis - 1 - pp
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Scores every empty cell for both colours and returns a 3x3 array of the best three. Row 0 is
    ''' the best; column 0 holds the combined score and columns 1 and 2 the 1-based x and y. A -1
    ''' score marks an empty slot. With myturn True, colour 2 is scored with the point weights and
    ''' colour 1 with the epoint weights; with False the colours swap.
    ''' </summary>
    Function AIpolicyfunc(ByVal myturn As Boolean)
        ' Index 0 later holds the per-cell total, and indexes 1 and 2 hold each colour's score.
        ' Row and column 0 of each board stay 0 because the loops start at 1.
        Dim scoreboard(2, boardsize, boardsize) As Integer
        Dim turn, enemy As Integer
        Dim alived As Boolean = False
        Dim ealived As Boolean = False
        If myturn Then
            turn = 2
            enemy = 1
        Else
            turn = 1
            enemy = 2
        End If

        For mx = 1 To boardsize
            For my = 1 To boardsize
                alived = False
                ealived = False
                ' Occupied cells get -1 on the turn board and 0 on the other, so their combined
                ' score is -1. That never beats the -1 start value of maxscore, so an occupied
                ' cell is never offered.
                If Not board(mx, my) = 0 Then
                    scoreboard(turn, mx, my) = -1
                    Continue For
                End If
                Dim point(7) As Integer
                Dim point2(7) As Integer
                Dim epoint(7) As Integer
                Dim epoint2(7) As Integer
                ' Four scans per direction for eight directions gives 32 scans per empty cell, or
                ' up to 12800 on an empty 20x20 board. abp repeats this at every node through both
                ' this function and AIvaluefunc.
                For i = 0 To 7
                    point(i) = searchdir(mx, my, turn, i)
                    point2(i) = searchdir2(mx, my, turn, i)
                    epoint(i) = searchdir(mx, my, enemy, i)
                    epoint2(i) = searchdir2(mx, my, enemy, i)
                Next
                For i = 0 To 3
                    ' Directions i and i+4 are opposite, so point(i)+point(i+4) is the number of
                    ' same-colour stones touching this cell along one line. Four or more means a
                    ' stone here makes at least five in a row.
                    If point(i) + point(i + 4) >= 4 Then
                        scoreboard(turn, mx, my) += 10000
                    ElseIf point(i) = point2(i) And point(i + 4) = point2(i + 4) Then
                        Select Case point(i) + point(4 + i) - 1
                            Case 0
                                ' isalive at distance point(i) tests the cell just past the run;
                                ' if it is empty, that end is open.
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 15
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 3
                                End If
                            Case 1
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    ' Both ends are open but the cells one step further are not
                                    ' empty, so the three cannot become an open four. The net gain
                                    ' is 100 - 90 = 10.
                                    If Not isalive(mx, my, point(i) + 1, i) And Not isalive(mx, my, point(i + 4) + 1, i + 4) Then
                                        scoreboard(turn, mx, my) -= 90
                                    End If
                                    scoreboard(turn, mx, my) += 100
                                    ' alived is kept per cell and shared by all four lines, so a
                                    ' second qualifying line adds another 100. Two threes through
                                    ' one empty cell score 100 + 100 + 100 = 300.
                                    If Not alived Then
                                        alived = True
                                    Else
                                        scoreboard(turn, mx, my) += 100
                                    End If
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 10
                                End If
                            Case 2
                                ' An open four scores 1000. A four with one open end is scored
                                ' like a three: 100 plus the bonus.
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 1000
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 100
                                    If Not alived Then
                                        alived = True
                                    Else
                                        scoreboard(turn, mx, my) += 100
                                    End If
                                End If
                        End Select
                    ElseIf point(i) < point2(i) And point(i + 4) = point2(i + 4) Then
                        Dim sum As Integer = point2(i) + point2(i + 4)
                        If sum = 1 Then
                            ' On the gapped side, point2(i)+1 tests the cell after the stones plus
                            ' the gap. On the solid side, point2(i+4) tests the cell right after
                            ' its run.
                            If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 2
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 100
                                If Not alived Then
                                    alived = True
                                Else
                                    scoreboard(turn, mx, my) += 100
                                End If
                            ElseIf isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 10
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(turn, mx, my) += 100
                            If Not alived Then
                                alived = True
                            Else
                                scoreboard(turn, mx, my) += 100
                            End If
                        End If
                    ElseIf point(i) = point2(i) And point(i + 4) < point2(i + 4) Then
                        Dim sum As Integer = point2(i) + point2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, point2(i), i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf isalive(mx, my, point2(i), i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 2
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, point2(i), i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 100
                                If Not alived Then
                                    alived = True
                                Else
                                    scoreboard(turn, mx, my) += 100
                                End If
                            ElseIf isalive(mx, my, point2(i), i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 10
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(turn, mx, my) += 100
                            If Not alived Then
                                alived = True
                            Else
                                scoreboard(turn, mx, my) += 100
                            End If
                        End If
                    ElseIf point(i) < point2(i) And point(i + 4) < point2(i + 4) Then
                        ' maxlevel is the larger number of stones found past a gap, taken over the
                        ' two sides. point2 minus point is exactly that far-group count.
                        Dim maxlevel As Integer
                        If point2(i) - point(i) >= point2(i + 4) - point(i + 4) Then
                            maxlevel = point2(i) - point(i)
                        Else
                            maxlevel = point2(i + 4) - point(i + 4)
                        End If
                        ' The expression equals the adjacent stones on both sides plus the smaller
                        ' far group. Example: own, empty, own on both sides gives point 1 and 1,
                        ' point2 2 and 2, maxlevel 1, and 4 - 1 = 3, which scores 800.
                        If point2(i + 4) + point2(i) - maxlevel >= 3 Then
                            scoreboard(turn, mx, my) += 800
                        ElseIf point(i) = 0 And point(i + 4) = 0 Then
                            If point2(i) = 3 And point2(i + 4) = 3 Then
                                scoreboard(turn, mx, my) += 800
                            ElseIf point2(i) = 3 Or point2(i + 4) = 3 Then
                                scoreboard(turn, mx, my) += 80
                            ElseIf point2(i) = 1 And point2(i + 4) = 1 Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf point2(i) = 2 And point2(i + 4) = 2 Then
                                If isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 80
                                Else
                                    scoreboard(turn, mx, my) += 8
                                End If
                            Else
                                If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 80
                                ElseIf Not isalive(mx, my, point2(i) + 1, i) And Not isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 8
                                Else
                                    ' Exactly one far end is open here. maxnumber picks side i
                                    ' when point2(i) is 2, otherwise side i+4, and that end alone
                                    ' decides between 80 and 8.
                                    Dim maxnumber As Integer
                                    If point2(i) = 2 Then
                                        maxnumber = i
                                    Else
                                        maxnumber = i + 4
                                    End If
                                    If isalive(mx, my, point2(maxnumber) + 1, maxnumber) Then
                                        scoreboard(turn, mx, my) += 80
                                    Else
                                        scoreboard(turn, mx, my) += 8
                                    End If
                                End If
                            End If
                        ElseIf (point2(i) = 1 And point2(i + 4) = 2 Or point2(i) = 2 And point2(i + 4) = 1) And Not isalive(mx, my, point2(i) + 1, i) And Not isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                            scoreboard(turn, mx, my) += 8
                        Else
                            scoreboard(turn, mx, my) += 80
                        End If
                    End If
                    ' Ladder for the other colour, with the same structure and its own constants.
                    ' Completing five for this colour is worth 15000 against 10000 for the first
                    ' colour, so such a cell outranks one that only completes five for the other.
                    If epoint(i) + epoint(i + 4) >= 4 Then
                        scoreboard(enemy, mx, my) += 15000
                    ElseIf epoint(i) = epoint2(i) And epoint(i + 4) = epoint2(i + 4) Then
                        Select Case epoint(i) + epoint(4 + i) - 1
                            Case 0
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 15
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 4
                                End If
                            Case 1
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                    If Not ealived Then
                                        ealived = True
                                    Else
                                        scoreboard(enemy, mx, my) += 120
                                    End If
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 12
                                End If
                            ' For a four with one open end, this colour scores 400, four times the
                            ' other colour's 100, while its second-line bonus stays at 120.
                            Case 2
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 1200
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 400
                                    If Not ealived Then
                                        ealived = True
                                    Else
                                        scoreboard(enemy, mx, my) += 120
                                    End If
                                End If
                        End Select
                    ElseIf epoint(i) < epoint2(i) And epoint(i + 4) = epoint2(i + 4) Then
                        Dim sum As Integer = epoint2(i) + epoint2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 4
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 120
                                If Not ealived Then
                                    ealived = True
                                Else
                                    scoreboard(enemy, mx, my) += 120
                                End If
                            ElseIf isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            End If
                        ElseIf sum >= 3 Then
                            ' A gapped pattern of three or more stones for this colour scores 400
                            ' here. AIvaluefunc and AIOrig use 120 for the same case.
                            scoreboard(enemy, mx, my) += 400
                            If Not ealived Then
                                ealived = True
                            Else
                                scoreboard(enemy, mx, my) += 120
                            End If
                        End If
                    ElseIf epoint(i) = epoint2(i) And epoint(i + 4) < epoint2(i + 4) Then
                        Dim sum As Integer = epoint2(i) + epoint2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, epoint2(i), i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf isalive(mx, my, epoint2(i), i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 4
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, epoint2(i), i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 120
                                If Not ealived Then
                                    ealived = True
                                Else
                                    scoreboard(enemy, mx, my) += 120
                                End If
                            ElseIf isalive(mx, my, epoint2(i), i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(enemy, mx, my) += 400
                            If Not ealived Then
                                ealived = True
                            Else
                                scoreboard(enemy, mx, my) += 120
                            End If
                        End If
                    ElseIf epoint(i) < epoint2(i) And epoint(i + 4) < epoint2(i + 4) Then
                        ' Same test as the maxlevel check on the other colour's ladder, with
                        ' Math.Max computing the larger far group inline.
                        If epoint2(i + 4) + epoint2(i) - Math.Max(epoint2(i) - epoint(i), epoint2(i + 4) - epoint(i + 4)) >= 3 Then
                            scoreboard(enemy, mx, my) += 1200
                        ElseIf epoint(i) = 0 And epoint(i + 4) = 0 Then
                            If epoint2(i) = 3 And epoint2(i + 4) = 3 Then
                                scoreboard(enemy, mx, my) += 1200
                            ElseIf epoint2(i) = 3 Or epoint2(i + 4) = 3 Then
                                scoreboard(enemy, mx, my) += 120
                            ElseIf epoint2(i) = 1 And epoint2(i + 4) = 1 Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf epoint2(i) = 2 And epoint2(i + 4) = 2 Then
                                If isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                Else
                                    scoreboard(enemy, mx, my) += 12
                                End If
                            Else
                                If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                ElseIf Not isalive(mx, my, epoint2(i) + 1, i) And Not isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 12
                                Else
                                    Dim maxnumber As Integer
                                    If epoint2(i) = 2 Then
                                        maxnumber = i
                                    Else
                                        maxnumber = i + 4
                                    End If
                                    If isalive(mx, my, epoint2(maxnumber) + 1, maxnumber) Then
                                        scoreboard(enemy, mx, my) += 120
                                    Else
                                        scoreboard(enemy, mx, my) += 12
                                    End If
                                End If
                            End If
                        ElseIf (epoint2(i) = 1 And epoint2(i + 4) = 2 Or epoint2(i) = 2 And epoint2(i + 4) = 1) And Not isalive(mx, my, epoint2(i) + 1, i) And Not isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                            scoreboard(enemy, mx, my) += 12
                        Else
                            scoreboard(enemy, mx, my) += 120
                        End If
                    End If
                Next
            Next
        Next
        ' Keeps a running top three by shifting rows down. The comparisons are strict, so on a tie
        ' the cell found first wins, scanning x in the outer loop and y in the inner loop.
        Dim maxscore(2, 2) As Integer
        ' Only column 0 is initialised. Rows that stay unfilled keep x and y at 0, so callers test
        ' the -1 score before reading coordinates.
        maxscore(0, 0) = -1
        maxscore(1, 0) = -1
        maxscore(2, 0) = -1
        For mx = 1 To boardsize
            For my = 1 To boardsize
                ' The total also goes into index 0 of the score array, but only maxscore leaves
                ' the function.
                scoreboard(0, mx, my) = scoreboard(1, mx, my) + scoreboard(2, mx, my)
                If scoreboard(0, mx, my) > maxscore(0, 0) Then
                    maxscore(2, 0) = maxscore(1, 0)
                    maxscore(2, 1) = maxscore(1, 1)
                    maxscore(2, 2) = maxscore(1, 2)
                    maxscore(1, 0) = maxscore(0, 0)
                    maxscore(1, 1) = maxscore(0, 1)
                    maxscore(1, 2) = maxscore(0, 2)
                    maxscore(0, 0) = scoreboard(0, mx, my)
                    maxscore(0, 1) = mx
                    maxscore(0, 2) = my
                ElseIf scoreboard(0, mx, my) > maxscore(1, 0) Then
                    maxscore(2, 0) = maxscore(1, 0)
                    maxscore(2, 1) = maxscore(1, 1)
                    maxscore(2, 2) = maxscore(1, 2)
                    maxscore(1, 0) = scoreboard(2, mx, my) + scoreboard(1, mx, my)
                    maxscore(1, 1) = mx
                    maxscore(1, 2) = my
                ElseIf scoreboard(0, mx, my) > maxscore(2, 0) Then
                    maxscore(2, 0) = scoreboard(0, mx, my)
                    maxscore(2, 1) = mx
                    maxscore(2, 2) = my
                End If
            Next
        Next
        ' Drops weaker candidates so the search branches less. slog gives the order of magnitude:
        ' slog(1200) = 3 and slog(850) = 2. If the best is at least one order above the second,
        ' both the second and third are dropped. The exception is a best score in the thousands
        ' with a second of 500 or more. Example: 1200 with 600 keeps both, while 1200 with 300
        ' leaves only the best.
        If (maxscore(0, 0) >= 0 And maxscore(1, 0) >= 0) Then
            ' The guard keeps slog away from a -1 first or second score. In the ElseIf, a third
            ' score of -1 makes slog return NaN; the comparison is then False and nothing is
            ' dropped.
            If (slog(maxscore(0, 0)) - slog(maxscore(1, 0)) >= 1) Then
                If Not (slog(maxscore(0, 0)) = 3 And maxscore(1, 0) >= 500) Then
                    maxscore(1, 0) = -1
                    maxscore(2, 0) = -1
                End If
            ElseIf (slog(maxscore(0, 0)) - slog(maxscore(2, 0)) >= 1) Then
                If Not (slog(maxscore(0, 0)) = 3 And maxscore(2, 0) >= 500) Then
                    maxscore(2, 0) = -1
                End If
            End If
        End If
        Return maxscore
    End Function
    ''' <summary>
    ''' Integer order of magnitude: 0 for 0, otherwise log10 rounded down. For example 99 gives 1
    ''' and 100 gives 2. A negative input gives NaN.
    ''' </summary>
    Function slog(ByVal x As Integer)
        If x = 0 Then
            Return 0
        Else
            ' Int rounds the Double down without changing its type, so callers receive a
            ' whole-number Double and compare it as a number.
            Return Int(Math.Log10(x))
        End If
    End Function

    ''' <summary>
    ''' Position evaluation, positive in favour of colour 1. It runs the same per-cell scoring, then
    ''' counts empty cells per colour by score band and weighs the counts. myturn is tested as a
    ''' Boolean, so any nonzero value, including CInt(True) = -1, selects turn 2 and enemy 1, as in
    ''' AIpolicyfunc.
    ''' </summary>
    Function AIvaluefunc(ByVal myturn As Integer)
        ' Built from scratch at each call. The scores depend only on the module board as it
        ' stands, including any trial stones abp has placed.
        Dim scoreboard(2, boardsize, boardsize) As Integer
        Dim turn, enemy As Integer
        Dim alived As Boolean = False
        Dim ealived As Boolean = False
        If myturn Then
            turn = 2
            enemy = 1
        Else
            turn = 1
            enemy = 2
        End If
        For mx = 1 To boardsize
            For my = 1 To boardsize
                alived = False
                ealived = False
                ' An occupied cell's -1 falls below every band, so occupied cells never add to
                ' mpoint or opoint.
                If Not board(mx, my) = 0 Then
                    scoreboard(turn, mx, my) = -1
                    Continue For
                End If
                Dim point(7) As Integer
                Dim point2(7) As Integer
                Dim epoint(7) As Integer
                Dim epoint2(7) As Integer
                For i = 0 To 7
                    point(i) = searchdir(mx, my, turn, i)
                    point2(i) = searchdir2(mx, my, turn, i)
                    epoint(i) = searchdir(mx, my, enemy, i)
                    epoint2(i) = searchdir2(mx, my, enemy, i)
                Next
                For i = 0 To 3
                    ' This ladder repeats AIpolicyfunc's with some constants changed; for example,
                    ' a five for the other colour is 12000 here. A change to one copy does not
                    ' carry over to the other.
                    If point(i) + point(i + 4) >= 4 Then
                        scoreboard(turn, mx, my) += 10000
                    ElseIf point(i) = point2(i) And point(i + 4) = point2(i + 4) Then
                        Select Case point(i) + point(4 + i) - 1
                            Case 0
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 15
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 3
                                End If
                            Case 1
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    If Not isalive(mx, my, point(i) + 1, i) And Not isalive(mx, my, point(i + 4) + 1, i + 4) Then
                                        scoreboard(turn, mx, my) -= 90
                                    End If
                                    scoreboard(turn, mx, my) += 100
                                    If Not alived Then
                                        alived = True
                                    Else
                                        scoreboard(turn, mx, my) += 100
                                    End If
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 10
                                End If
                            Case 2
                                If isalive(mx, my, point(i), i) And isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 1000
                                ElseIf isalive(mx, my, point(i), i) Or isalive(mx, my, point(i + 4), i + 4) Then
                                    scoreboard(turn, mx, my) += 100
                                    If Not alived Then
                                        alived = True
                                    Else
                                        scoreboard(turn, mx, my) += 100
                                    End If
                                End If
                        End Select
                    ElseIf point(i) < point2(i) And point(i + 4) = point2(i + 4) Then
                        Dim sum As Integer = point2(i) + point2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 2
                            End If
                        ElseIf sum = 2 Then
                            ' Here a gapped two-stone pattern with both far ends open scores 80
                            ' with a 100 second-line bonus. AIpolicyfunc gives 100 for the same
                            ' shape.
                            If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 80
                                If Not alived Then
                                    alived = True
                                Else
                                    scoreboard(turn, mx, my) += 100
                                End If
                            ElseIf isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4), i + 4) Then
                                scoreboard(turn, mx, my) += 10
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(turn, mx, my) += 100
                            If Not alived Then
                                alived = True
                            Else
                                scoreboard(turn, mx, my) += 100
                            End If
                        End If
                    ElseIf point(i) = point2(i) And point(i + 4) < point2(i + 4) Then
                        Dim sum As Integer = point2(i) + point2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, point2(i), i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf isalive(mx, my, point2(i), i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 2
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, point2(i), i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 80
                                If Not alived Then
                                    alived = True
                                Else
                                    scoreboard(turn, mx, my) += 100
                                End If
                            ElseIf isalive(mx, my, point2(i), i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                scoreboard(turn, mx, my) += 10
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(turn, mx, my) += 100
                            If Not alived Then
                                alived = True
                            Else
                                scoreboard(turn, mx, my) += 100
                            End If
                        End If
                    ElseIf point(i) < point2(i) And point(i + 4) < point2(i + 4) Then
                        Dim maxlevel As Integer
                        If point2(i) - point(i) >= point2(i + 4) - point(i + 4) Then
                            maxlevel = point2(i) - point(i)
                        Else
                            maxlevel = point2(i + 4) - point(i + 4)
                        End If
                        If point2(i + 4) + point2(i) - maxlevel >= 3 Then
                            scoreboard(turn, mx, my) += 800
                        ElseIf point(i) = 0 And point(i + 4) = 0 Then
                            If point2(i) = 3 And point2(i + 4) = 3 Then
                                scoreboard(turn, mx, my) += 800
                            ElseIf point2(i) = 3 Or point2(i + 4) = 3 Then
                                scoreboard(turn, mx, my) += 80
                            ElseIf point2(i) = 1 And point2(i + 4) = 1 Then
                                scoreboard(turn, mx, my) += 8
                            ElseIf point2(i) = 2 And point2(i + 4) = 2 Then
                                If isalive(mx, my, point2(i) + 1, i) Or isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 80
                                Else
                                    scoreboard(turn, mx, my) += 8
                                End If
                            Else
                                If isalive(mx, my, point2(i) + 1, i) And isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 80
                                ElseIf Not isalive(mx, my, point2(i) + 1, i) And Not isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                                    scoreboard(turn, mx, my) += 8
                                Else
                                    Dim maxnumber As Integer
                                    If point2(i) = 2 Then
                                        maxnumber = i
                                    Else
                                        maxnumber = i + 4
                                    End If
                                    If isalive(mx, my, point2(maxnumber) + 1, maxnumber) Then
                                        scoreboard(turn, mx, my) += 80
                                    Else
                                        scoreboard(turn, mx, my) += 8
                                    End If
                                End If
                            End If
                        ElseIf (point2(i) = 1 And point2(i + 4) = 2 Or point2(i) = 2 And point2(i + 4) = 1) And Not isalive(mx, my, point2(i) + 1, i) And Not isalive(mx, my, point2(i + 4) + 1, i + 4) Then
                            scoreboard(turn, mx, my) += 8
                        Else
                            scoreboard(turn, mx, my) += 80
                        End If
                    End If
                    ' The other colour's ladder differs from AIpolicyfunc's in several constants:
                    ' 12000 for five, 240 for an open three, 300 for a four with one open end, and
                    ' 120 for a gapped three or more.
                    If epoint(i) + epoint(i + 4) >= 4 Then
                        scoreboard(enemy, mx, my) += 12000
                    ElseIf epoint(i) = epoint2(i) And epoint(i + 4) = epoint2(i + 4) Then
                        Select Case epoint(i) + epoint(4 + i) - 1
                            Case 0
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 18
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 4
                                End If
                            Case 1
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    ' An open three for this colour scores 240, double
                                    ' AIpolicyfunc's 120, while a second such line adds only 120
                                    ' more.
                                    scoreboard(enemy, mx, my) += 240
                                    If Not ealived Then
                                        ealived = True
                                    Else
                                        scoreboard(enemy, mx, my) += 120
                                    End If
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 12
                                End If
                            Case 2
                                If isalive(mx, my, epoint(i), i) And isalive(mx, my, epoint(i + 4), i + 4) Then
                                    scoreboard(enemy, mx, my) += 1200
                                ElseIf isalive(mx, my, epoint(i), i) Or isalive(mx, my, epoint(i + 4), i + 4) Then
                                    ' A four with one open end scores 300 here, compared with 400
                                    ' in AIpolicyfunc and 120 in AIOrig.
                                    scoreboard(enemy, mx, my) += 300
                                    If Not ealived Then
                                        ealived = True
                                    Else
                                        scoreboard(enemy, mx, my) += 120
                                    End If
                                End If
                        End Select
                    ElseIf epoint(i) < epoint2(i) And epoint(i + 4) = epoint2(i + 4) Then
                        Dim sum As Integer = epoint2(i) + epoint2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 4
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 120
                                If Not ealived Then
                                    ealived = True
                                Else
                                    scoreboard(enemy, mx, my) += 120
                                End If
                            ElseIf isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4), i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            End If
                        ElseIf sum >= 3 Then
                            ' A gapped pattern of three or more stones scores 120 plus the bonus
                            ' here, compared with 400 in AIpolicyfunc.
                            scoreboard(enemy, mx, my) += 120
                            If Not ealived Then
                                ealived = True
                            Else
                                scoreboard(enemy, mx, my) += 120
                            End If
                        End If
                    ElseIf epoint(i) = epoint2(i) And epoint(i + 4) < epoint2(i + 4) Then
                        Dim sum As Integer = epoint2(i) + epoint2(i + 4)
                        If sum = 1 Then
                            If isalive(mx, my, epoint2(i), i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf isalive(mx, my, epoint2(i), i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 4
                            End If
                        ElseIf sum = 2 Then
                            If isalive(mx, my, epoint2(i), i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 120
                                If Not ealived Then
                                    ealived = True
                                Else
                                    scoreboard(enemy, mx, my) += 120
                                End If
                            ElseIf isalive(mx, my, epoint2(i), i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                scoreboard(enemy, mx, my) += 12
                            End If
                        ElseIf sum >= 3 Then
                            scoreboard(enemy, mx, my) += 120
                            If Not ealived Then
                                ealived = True
                            Else
                                scoreboard(enemy, mx, my) += 120
                            End If
                        End If
                    ElseIf epoint(i) < epoint2(i) And epoint(i + 4) < epoint2(i + 4) Then
                        If epoint2(i + 4) + epoint2(i) - Math.Max(epoint2(i) - epoint(i), epoint2(i + 4) - epoint(i + 4)) >= 3 Then
                            scoreboard(enemy, mx, my) += 1200
                        ElseIf epoint(i) = 0 And epoint(i + 4) = 0 Then
                            If epoint2(i) = 3 And epoint2(i + 4) = 3 Then
                                scoreboard(enemy, mx, my) += 1200
                            ElseIf epoint2(i) = 3 Or epoint2(i + 4) = 3 Then
                                scoreboard(enemy, mx, my) += 120
                            ElseIf epoint2(i) = 1 And epoint2(i + 4) = 1 Then
                                scoreboard(enemy, mx, my) += 12
                            ElseIf epoint2(i) = 2 And epoint2(i + 4) = 2 Then
                                If isalive(mx, my, epoint2(i) + 1, i) Or isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                Else
                                    scoreboard(enemy, mx, my) += 12
                                End If
                            Else
                                If isalive(mx, my, epoint2(i) + 1, i) And isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 120
                                ElseIf Not isalive(mx, my, epoint2(i) + 1, i) And Not isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                                    scoreboard(enemy, mx, my) += 12
                                Else
                                    Dim maxnumber As Integer
                                    If epoint2(i) = 2 Then
                                        maxnumber = i
                                    Else
                                        maxnumber = i + 4
                                    End If
                                    If isalive(mx, my, epoint2(maxnumber) + 1, maxnumber) Then
                                        scoreboard(enemy, mx, my) += 120
                                    Else
                                        scoreboard(enemy, mx, my) += 12
                                    End If
                                End If
                            End If
                        ElseIf (epoint2(i) = 1 And epoint2(i + 4) = 2 Or epoint2(i) = 2 And epoint2(i + 4) = 1) And Not isalive(mx, my, epoint2(i) + 1, i) And Not isalive(mx, my, epoint2(i + 4) + 1, i + 4) Then
                            scoreboard(enemy, mx, my) += 12
                        Else
                            scoreboard(enemy, mx, my) += 120
                        End If
                    End If
                Next
            Next
        Next
        ' Resets the module-level band counters, so mpoint and opoint only ever hold the last
        ' evaluation's counts.
        ReDim mpoint(4), opoint(4)
        For mx = 1 To boardsize
            For my = 1 To boardsize
                ' Bands: 10000 and up go to index 4, 1000 to 3, 100 to 2, 10 to 1. Case Is takes
                ' the first match, so each cell lands in at most one band. scoreboard(1) always
                ' feeds mpoint and scoreboard(2) always feeds opoint, whichever side is to move.
                Select Case scoreboard(2, mx, my)
                    Case Is >= 10000
                        opoint(4) += 1
                    Case Is >= 1000
                        opoint(3) += 1
                    Case Is >= 100
                        opoint(2) += 1
                    Case Is >= 10
                        opoint(1) += 1
                End Select
                ' Scores from 0 to 9 match no band and are not counted at all.
                Select Case scoreboard(1, mx, my)
                    Case Is >= 10000
                        mpoint(4) += 1
                    Case Is >= 1000
                        mpoint(3) += 1
                    Case Is >= 100
                        mpoint(2) += 1
                    Case Is >= 10
                        mpoint(1) += 1
                End Select
            Next
        Next
        ' Each band-1 cell, scoring 10 to 99, counts once for its colour before any weighting.
        Dim ret As Integer = mpoint(1), retop As Integer = opoint(1)
        ' The side to move gets the linear weights: 10 per band-2 cell, 100 per band-3 cell and
        ' 2000 per band-4 cell. That is colour 1 when myturn is set and colour 2 otherwise. The
        ' waiting side gets the discounted formula. Example with myturn set: opoint(3) = 3 adds
        ' (3-2)*100+20 = 120, opoint(4) = 1 adds 100, and opoint(2) = 3 adds (3-1)*10+5 = 25.
        If myturn Then
            ' For the waiting side, one band-3 cell adds 10 and two add 20; from the third on,
            ' each extra cell adds 100.
            If opoint(3) >= 2 Then
                retop += (opoint(3) - 2) * 100 + 20
            Else
                retop += opoint(3) * 10
            End If

            ' Two or more band-4 cells for the waiting side add a flat 2000 whatever their number,
            ' which on its own passes abp's 1000 threshold. A single one adds only 100.
            If opoint(4) > 1 Then
                retop += 2000
            ElseIf opoint(4) = 1 Then
                retop += 100
            End If

            ' The first band-2 cell adds 5, and each further one adds 10.
            If opoint(2) > 0 Then
                retop += (opoint(2) - 1) * 10 + 5
            End If

            ' One band-4 cell for the side to move is worth 2000. That is past the 1000 threshold
            ' where abp stops, unless the other side's total offsets it.
            ret += mpoint(2) * 10 + mpoint(3) * 100 + mpoint(4) * 2000
        Else
            ' Same discounted formula applied to colour 1 when colour 2 is the side to move.
            If mpoint(3) >= 2 Then
                ret += (mpoint(3) - 2) * 100 + 20
            Else
                ret += mpoint(3) * 10
            End If

            If mpoint(4) > 1 Then
                ret += 2000
            ElseIf mpoint(4) = 1 Then
                ret += 100
            End If

            If mpoint(2) > 0 Then
                ret += (mpoint(2) - 1) * 10 + 5
            End If

            ' Colour 2, now the side to move, gets the linear weights.
            retop += opoint(2) * 10 + opoint(3) * 100 + opoint(4) * 2000
        End If
        ' Positive favours colour 1. Example with myturn set: mpoint(1) 3 and mpoint(2) 2 give 3 +
        ' 20 = 23; opoint(1) 4 and opoint(2) 1 give 4 + 5 = 9; the result is 14.
        Return ret - retop
    End Function
End Module
