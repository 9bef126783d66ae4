''' <summary>
''' Each test runs the built game as a child process with scripted input and reads what it prints.
''' Scripts are lines joined by "|"; a blank line answers a Console.Read.
''' </summary>
Public Class GameTests
    ''' <summary>
    ''' The game is the built TownBuilderQuest.dll found beside the test output, so Play launches it
    ''' through the dotnet host instead of as an executable.
    ''' </summary>
    Private Shared ReadOnly Game As String = Path.Combine(AppContext.BaseDirectory, "TownBuilderQuest.dll")
    ' A menu prints this without end once the input has run out, so a run stops at it.
    Private Const OutOfInput As String = "You can't do that m'lord. Press Enter to Retry"
    ''' <summary>
    ''' The town overview prints this warning. The DEBUG_TEST mode shows it on the first day, while
    ''' a fresh Normal town does not.
    ''' </summary>
    Private Const FarmerWarning As String = "WARNING IF YOU DO NOT ASSIGN MORE FARMERS"

    ''' <summary>
    ''' Play sends the whole script to the game, closes its input, and collects output on a
    ''' background task. Collection stops when the stream ends (the game quit) or when OutOfInput
    ''' appears (a menu is looping on empty input). The game is then killed regardless, so no child
    ''' process outlives the test.
    ''' </summary>
    Private Shared Function Play(script As String) As String
        Dim start As New ProcessStartInfo("dotnet", """" & Game & """") With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using running = Process.Start(start)
            ' Each "|" becomes a newline, and one more is added so the last entry is also
            ' submitted. For example, "Y|N" is sent as "Y", newline, "N", newline.
            running.StandardInput.Write(script.Replace("|", vbLf) & vbLf)
            ' Closing stdin makes later reads see end of input, which is what drives a menu into
            ' printing OutOfInput repeatedly.
            running.StandardInput.Close()
            Dim printed As New StringBuilder
            Dim reading = Task.Run(Sub()
                                       Dim buffer(4095) As Char
                                       Dim count = running.StandardOutput.Read(buffer, 0, buffer.Length)
                                       ' The whole collected text is searched after every chunk,
                                       ' so the marker is found even when it is split across two
                                       ' reads.
                                       While count > 0 AndAlso Not printed.Append(buffer, 0, count).ToString().Contains(OutOfInput)
                                           count = running.StandardOutput.Read(buffer, 0, buffer.Length)
                                       End While
                                   End Sub)
            ' A run that neither ends nor reaches the marker within 60 seconds is treated as hung.
            Dim finished = reading.Wait(TimeSpan.FromSeconds(60))
            ' Kill(True) ends the whole process tree. This closes the output pipe, so a reader
            ' still blocked on Read can return.
            running.Kill(True)
            ' This short wait lets the reader finish after the kill before the collected text is
            ' returned.
            reading.Wait(TimeSpan.FromSeconds(5))
            ' The assertion comes only after the kill, so a failed test never leaves the game
            ' running.
            Assert.True(finished, "The game neither ended nor ran out of input within 60 s.")
            Return printed.ToString()
        End Using
    End Function

    ''' <summary>Starts a game in this mode as King of Camelot, then plays the script.</summary>
    Private Shared Function Town(mode As String, script As String) As String
        ' The first "Y" answers the title prompt, then the mode, the king's name "King" and the
        ' village name "Camelot" follow. The two blank lines answer the reads that come before the
        ' first overview.
        Return Play("Y|" & mode & "|King|Camelot|||" & script)
    End Function

    Private Shared Function EndTurns(count As Integer) As String
        ' A night reads up to three characters; spare blank lines are ignored by the menu.
        Return String.Concat(Enumerable.Repeat("6|||||", count))
    End Function

    ''' <summary>What the first group of the pattern caught, each time it was printed.</summary>
    Private Shared Function Shown(printed As String, pattern As String) As String()
        ' Matches are returned in print order, so Last() gives the newest value. A pattern that
        ' never matched yields an empty array, and Last() would then throw.
        Return Regex.Matches(printed, pattern).Select(Function(found) found.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Sub InfoShowsTheRoadmapAndReturnsToTheTitle()
        ' "INFO" opens the info screen, the blank line goes back, and "no" quits. Seeing the title
        ' question twice proves the return to the title.
        Dim printed = Play("INFO||no|")
        Assert.Contains("Roadmap", printed)
        Assert.Contains("Press enter to go back.", printed)
        Assert.Equal(2, Regex.Matches(printed, "Would you like to start Town Builder\?").Count)
    End Sub

    <Fact>
    Sub AnyOtherAnswerQuits()
        Dim printed = Play("no|")
        Assert.Contains("Okay", printed)
        ' TrimEnd drops the final newline, so the quit prompt must be the very last text printed.
        Assert.EndsWith("Press any enter to quit.", printed.TrimEnd())
    End Sub

    <Fact>
    Sub YStartsAGame()
        Dim printed = Play("Y")
        Assert.Contains("/////////////////", printed)
        Assert.Contains("Please type N for Normal. And H for Hard.", printed)
    End Sub

    <Fact>
    Sub YesAlsoStartsAGame()
        Assert.Contains("Please type N for Normal. And H for Hard.", Play("yes"))
    End Sub

    <Fact>
    Sub SetUpAsksAgainForAWrongModeAndGivesEachModeItsGold()
        ' "Q" is refused before "N" is accepted. Using the same name for king and village draws
        ' the narcissism remark.
        Dim printed = Play("Y|Q|N|Arthur|Arthur||")
        Assert.Contains("Please make sure you're typing N or H.", printed)
        Assert.Contains("Hello Arthur welcome to your new village.", printed)
        Assert.Contains("A bit narcissistic aren't we m'lord?", printed)
        Assert.Contains("Gold : 2000", printed)
        ' A separate run is needed because a mode is chosen only once per game.
        Dim hard = Town("H", "")
        Assert.Contains("Gold : 1000", hard)
        Assert.Contains("Week : 1", hard)
    End Sub

    <Fact>
    Sub OverviewShowsTheTownAndRefusesChoicesOutOfRange()
        ' 7 is one past the highest overview choice, so it is refused. The run then ends on the
        ' refusal loop.
        Dim printed = Town("N", "7")
        For Each line In {"Villagers : 7", "Morale : 100", "Day : 1", "Week : 0", "Please make sure your number is between 1 and 6 m'lord..."}
            Assert.Contains(line, printed)
        Next
        Assert.DoesNotContain(FarmerWarning, printed)
        Assert.Contains(FarmerWarning, Town("DEBUG_TEST", ""))
    End Sub

    <Fact>
    Sub BuyingChargesThePriceAndRefusesWhatGoldCannotCover()
        ' 2 coal mines at 150, 3 schools at 350 each, then a school at 1400 that 650 gold can't buy.
        Dim printed = Town("N", "1|2|2|5|3|5|1|1|x||8|3|")
        Assert.Contains("5. School $1400", printed)
        Assert.Contains("Please Enter Numbers only m'lord...", printed)
        Assert.Contains("Coal Mines : 2.", printed)
        Assert.Contains("Schools : 3.", printed)
        ' 2000 - 2 × 150 = 1700, and 1700 - 3 × 350 = 650. That is the final gold, which the
        ' refused 1400 school leaves unchanged.
        Assert.Equal("650", Shown(printed, "Gold : (\S+)").Last())
    End Sub

    <Fact>
    Sub EventsCostGoldChangeMoraleAndStopAtSevenAWeek()
        ' Eight attempts to host are made, one per night. The seventh reaches the weekly cap, so
        ' the eighth draws the refusal.
        Dim printed = Town("DEBUG_TEST", "1|" & String.Concat(Enumerable.Repeat("6|||", 8)) & "8")
        Assert.Equal(7, Regex.Matches(printed, "You decide to host an event\.").Count)
        Assert.Equal(7, Regex.Matches(printed, "The event went (horrible|spectacular|well)!").Count)
        Assert.Contains("M'lord, its in your best intrest not to host anymore until later.", printed)
        ' Distinct collapses the repeated gold lines into the starting balance plus one value
        ' after each of the seven events. This relies on each event changing the gold.
        Dim gold = Shown(printed, "Gold : (\S+)").Select(Function(amount) CDec(amount)).Distinct().ToArray()
        Assert.Equal(8, gold.Length)
        For hosted = 1 To 7
            ' Each difference between consecutive balances is the cost of one event.
            Assert.InRange(gold(hosted - 1) - gold(hosted), 100, 498)
        Next
        Assert.NotEqual("100", Shown(printed, "Morale : (\S+)").Last())

        ' In this poorer Normal town the refusal appears without any event being hosted.
        Dim poor = Town("N", "1|1|9|6||8")
        Assert.Contains("M'lord, its in your best intrest not to host anymore until later.", poor)
        Assert.DoesNotContain("You decide to host an event.", poor)
    End Sub

    <Fact>
    Sub SellingPaysAndSendsSurplusWorkersBack()
        ' 3 farms and 7 farmers; selling 2 farms leaves room for 5. No tavern is owned, so selling 3 is refused.
        Dim printed = Town("N", "1|4|3|8|4|3|7|6|2|4|2|1|x||1|3|7|3||4|6")
        Assert.Contains("Please Enter Numbers only m'lord....", printed)
        Assert.Contains("Farms : 1. You have 5 villagers assigned to them.", printed)
        Assert.Contains("Gold : 1760", printed)
        Assert.Contains("Taverns : 0", printed)
        Assert.Contains("You have 2 unassigned villagers.", printed)
    End Sub

    <Fact>
    Sub StatsListTheTown()
        Dim printed = Town("N", "3|")
        For Each line In {"Research : 0", "Taverns : 0", "Farms : 0. You have 0 villagers assigned to them.", "Gold : 2000", "Total Villagers : 7/7", "Total Homeless : 0"}
            Assert.Contains(line, printed)
        Next
    End Sub

    <Fact>
    Sub RolesAreAssignedWithinVillagersAndRoom()
        ' 1 coal mine and 1 school; 8 scholars exceed the villagers, 5 miners the room, and
        ' scholars are not unassigned.
        Dim printed = Town("N", "1|2|1|5|1|8|4|4|8|1|5|1|3|1|-2|4|2|4|-1|6")
        Assert.DoesNotContain("Scholars : 8 /", printed)
        Assert.DoesNotContain("Coal miners : 5 /", printed)
        Assert.Contains("1. Assign Coal miners : 3 / 4", printed)
        Assert.Contains("1. Assign Coal miners : 1 / 4", printed)
        Assert.DoesNotContain("Scholars : 1 / 25", printed)
        Assert.Contains("You have 4 unassigned villagers.", printed)
        Assert.Contains("4. Assign Scholars : 2 / 25", printed)
    End Sub

    <Fact>
    Sub ResearchUnlocksOnlyWithEnoughPoints()
        ' The printed research falls from 80 to 5 when the unlock succeeds. The earlier attempt,
        ' made before enough research had built up, is refused.
        Dim printed = Town("DEBUG_TEST", "4|3|50|2|30|4|20|6|5|4||6|" & EndTurns(6) & "5|4|6")
        Assert.Contains("Not enough research points m'lord.", printed)
        Assert.Contains("You have 80 research m'lord.", printed)
        Assert.Contains("Great investment m'lord.", printed)
        Assert.Contains("You have 5 research m'lord.", printed)
        Assert.Contains("BETTER SCHOOLS UNLOCKED*", printed)
    End Sub

    <Fact>
    Sub EndingTurnsEvictsChargesAndRollsTheWeek()
        ' 100 villagers with 40 farmers: room for 87, so 13 of the 20 unassigned become homeless.
        Dim printed = Town("DEBUG_TEST", "4|3|40|2|30|4|10|6|" & EndTurns(1) & "3||" & EndTurns(5) & "4|6")
        Assert.Contains("Gold : 998350", printed)
        Assert.Contains("Day : 2", printed)
        Assert.Contains("Total Homeless : 13", printed)
        Assert.Contains("Morale : 87", printed)
        ' One ended turn moves Day to 2. After six ended turns in total, Week rolls from 0 to 1
        ' and Day returns to 1.
        Assert.Equal("1", Shown(printed, "Week : (\S+)").Last())
        Assert.Equal("1", Shown(printed, "Day : (\S+)").Last())
        Assert.Contains("4. Assign Scholars : 0 / 250", printed)
        ' 7 unassigned, 10 scholars back and 10 from taverns; an uprising that night takes 2.
        Assert.Contains(Shown(printed, "You have (\d+) unassigned").Last(), {"27", "25"})
    End Sub

    <Fact>
    Sub RunningOutOfGoldEndsTheGame()
        Dim printed = Town("N", "1|1|9|8|" & EndTurns(2))
        Assert.Contains("Due to poor management of money", printed)
        ' The final score of 9 is what this game prints after the Normal town runs dry over two
        ' nights.
        Assert.Contains("Your final score is 9", printed)
        ' The game exits instead of looping, so Play stopped because the output ended, not because
        ' it saw the marker.
        Assert.DoesNotContain(OutOfInput, printed)
    End Sub

    <Fact>
    Sub HappyNightsNeverShowThePlaceholder()
        ' Taverns sold, so no villager is ever homeless and morale stays at 100.
        Dim printed = Town("DEBUG_TEST", "2|1|10|7|4|3|50|2|30|6|" & EndTurns(18))
        Assert.Contains("Week : 3", printed)
        Assert.Contains("The night passes peacefully", printed)
        ' A peaceful night must print its real message, never this placeholder line.
        Assert.DoesNotContain("YOU SHOULDNT SEE THIS", printed)
    End Sub
End Class
