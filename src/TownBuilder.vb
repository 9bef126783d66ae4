''' <summary>
''' Runs a console town-management game. Main shows a start menu, sets the starting gold and
''' villagers by difficulty, and then loops over turns. In each turn the player uses the buy, sell,
''' stats, assign-roles and research menus before ending the turn. Ending a turn applies morale,
''' housing, income, weekly research and tavern growth, rolls a night event, and checks the loss
''' conditions that call Endgame, which prints a score and ends the process. All state lives in
''' module-level fields: ary_RoleList counts villagers by slot (0 unassigned, 1 miners, 2 guards, 3
''' farmers, 4 homeless, 5 scholars, 6 performers), TakeInput leaves each menu choice in
''' dec_selection, and BuyBuildings and SellBuildings hand back the new building count through
''' int_FunctionResult.
''' </summary>
Module TownBuilder
    ''''''-------------------------------Start Of Uncaterogized Variables -------------------------
    Property str_Mode As String = "" 'This is the variable that holds the mode the player starts in.
    Property str_Name As String = "" 'This is the variable that holds the name of the player
    Property str_VersionNo As String = "0.0.6a" 'This is the version number of the game.

    Property str_TownName As String = "" 'This is the name of the town. This can be changed at anytime.
    ''' <summary>
    ''' Despite the prefix this is a Decimal; every buy, sell, event cost and turn income changes
    ''' it, and the turn ends the game when it is not above 0.
    ''' </summary>
    Property int_money As Decimal = 0 'This is the money amount.

    'These two work together when retrieving data from the console. THey aid in completing tasks.
    Property str_Selection As String = "" 'This is what is being collected from the console
    ''' <summary>
    ''' Shared by every menu. It holds the last menu choice, and AssignRoles also puts typed
    ''' amounts here, so readers must expect resets to 0.
    ''' </summary>
    Property dec_selection As Decimal = 0 'This is what we use to make sure that the input is always a number so we can easily manipulate it.

    ''' <summary>
    ''' A two-state flag, "Good" or "Bad", that only TakeInput reads; TakeInput sets it to "Bad"
    ''' both on entry and on exit, so no stale "Good" carries into the next prompt.
    ''' </summary>
    Property str_SelectionGood As String = "Bad" 'This holds the answer to the question IS INPUT WITHIN RANGE?
    ''' <summary>
    ''' Also reused by BuyBuildings and SellBuildings to hold the quantity typed, and TakeInput
    ''' resets it to 0 on each call, so its value only means something right after the code that set
    ''' it.
    ''' </summary>
    Property int_EnteredAmount As Integer = 0 'This holds the value of how many times you've entered an
    ''' <summary>
    ''' Each tavern adds villagers at every week end: 1 each, or 2 each once the tavern research
    ''' flag is set.
    ''' </summary>
    Property int_Taverns As Integer = 0 'This variable makes it so that leaving buildings to look like they have them
    ''' <summary>
    ''' Runs from 1 to 6; when the turn end raises it to 7 it is reset to 1 and int_Week goes up, so
    ''' one week is six turns.
    ''' </summary>
    Property int_Day As Integer = 1
    ''' <summary>
    ''' Starts at 0 in Normal and at 1 in Hard; while it is 0 the turn end prints only the peaceful
    ''' night and skips every other night event, which gives Normal a quiet first week.
    ''' </summary>
    Property int_Week As Integer = 0 'So it can validate the time passed.
    Property int_GuardPosts As Integer = 0
    Property int_CoalMines As Integer = 0
    Property int_Farms As Integer = 0
    ''' <summary>
    ''' A scratch value reused for every roll in the game: the greeting choice, event cost, event
    ''' outcome, the night roll and the sub-rolls inside night events.
    ''' </summary>
    Property int_RandomEvent As Integer = 0 'This is to assign an integer value to random events
    ''' <summary>
    ''' The return channel for BuyBuildings and SellBuildings; read it right after the call.
    ''' </summary>
    Property int_FunctionResult As Integer = 0 'This tells functions if they're needed or not.
    ''' <summary>
    ''' The school price grows with this count as (int_Schools + 1) * 350, so the first school costs
    ''' 350 and the second 700.
    ''' </summary>
    Property int_Schools As Integer = 0 'This assigns the school value m'lord.

    ''' <summary>
    ''' Main replaces this six-element array with a seven-element one before any game code reads it,
    ''' because the role slots run from 0 to 6.
    ''' </summary>
    Public ary_RoleList(5) As Integer
    Public Int_Endgame As Integer = 0 'This is simply a lever that terminates the ingame asyncronous event.
    ''' <summary>
    ''' Set only in Endgame; because it is an Integer, each fractional result of the score formula
    ''' is rounded when it is stored.
    ''' </summary>
    Public Int_Score As Integer = 0

    ''' <summary>
    ''' Declared as Object, so arithmetic and comparisons on it are late bound, which needs Option
    ''' Strict to be off; it grows only at week ends and is spent in the research menu.
    ''' </summary>
    Public Property int_Research As Object = 0
    ''' <summary>
    ''' Recomputed on every turn end from the current scholars, but added to int_Research only when
    ''' a week ends.
    ''' </summary>
    Public Property int_WeeklyResearch As Object = 0
    ''' <summary>
    ''' Either 0 or 1; the night event sets it to 1, which doubles the research added at the week
    ''' end, and the week end resets it to 0.
    ''' </summary>
    Public Property int_doubleResearch As Integer = 0
    ''' <summary>
    ''' Five research flags, where 0 means not bought and 1 means bought: 0 taverns, 1 coal mines, 2
    ''' barracks, 3 schools, 4 score. Formulas use each flag as the multiplier (flag + 1), so buying
    ''' one doubles its effect.
    ''' </summary>
    Public ary_Unlockables As Integer() = New Integer(4) {}
    ''' <summary>
    ''' An Object that starts at 100; the turn end caps it back to 100, and a value below 10 there
    ''' ends the game.
    ''' </summary>
    Public int_Morale As Object = 100

    ''' <summary>
    ''' Starts at 10, drops by 1 with each hosted event and is reset to 10 at each week end. Events
    ''' are refused once it is below 4, so at most seven can be held per week (10 down to 4). It
    ''' also sets the range of the outcome roll.
    ''' </summary>
    Public int_joustUpper As Object = 10 'This stops joust spam.

    '_________________________________________________________________________________________________
    Public int_Tents As Integer
    ''' <summary>
    ''' The outer While is the start menu: Y or YES starts the game, INFO shows the roadmap and
    ''' returns to the menu, and any other answer falls to the exit code after the loop.
    ''' </summary>
    Sub Main()
        Console.BackgroundColor = ConsoleColor.DarkCyan
        Console.ForegroundColor = ConsoleColor.White
        ' The ReDim has no lasting effect, because the next line assigns a new seven-element array
        ' whose slot 0 gives 7 starting unassigned villagers.
        ReDim ary_RoleList(4) 'Redim's the array to what we want
        ary_RoleList = New Integer(6) {7, 0, 0, 0, 0, 0, 0} 'If you make this assignment somewhere else, then and if you resize it to be bigger then it will be a mistake.


        Console.WriteLine("Starting up Town Builder Quest....")
        ' Delay is a busy-wait loop, so this pause depends on CPU speed rather than on a fixed
        ' time.
        Delay(500)
        While (True)
            Console.Clear()
            Console.WriteLine("Version : " & str_VersionNo)
            Console.WriteLine("")
            Console.WriteLine("Would you like to start Town Builder?")
            Console.WriteLine("Type Y or Yes, or any other letter for no. Or type Info, to learn about the current build and roadmap.")
            str_Selection = Console.ReadLine.ToUpper
            If str_Selection = "Y" Or str_Selection = "YES" Then
                ' Console.SetWindowSize is supported only on Windows in .NET, so the resize is
                ' skipped on other platforms to avoid an exception.
                If OperatingSystem.IsWindows() Then Console.SetWindowSize(99, 48)
                Console.Clear()
                Delay(550)


                Console.Write(
"@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@       ///       @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@      /////      @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@     ///////     @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@    /////////    @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@   ///////////   @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@  /////////////  @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@ /////////////// @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@                   /////////////////                     @@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@               %%#/%%%%#//%%%//#%%%%/                    @@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@  //         %%%%%%%%%%%%%%%%%%%%%%%%%%%%%         //    @@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@/////          %%######################%%         /////  @@@@@@@@@@@@@@@@
@@@@@@@@@@@@     ////////           &&&&&&&&&&&&&&&&&&&           //////// @@@@@@@@@@@@@@@@
@@@@@@@@@@@@    //////////          &&&&&&&&&&&&&&&&&&&          //////////     @@@@@@@@@@@
@@@@@@@@@@@@  %/%%#/%%/%%%/         &&&&&&&/****#&&%%&&         /%%%/%%/#%%/%   @@@@@@@@@@@
@@@@@@@@@@@@ %%%%%%%%%%%%%%%%       &&&&&&&*****/&&&&&&       %%%%%%%%%%%%%%%%  @@@@@@@@@@@
@@@@@@@@@@@@   ##&&&&&&&###         &&&&&&&*****/&&&&&&         ###&&&&&&&##    @@@@@@@@@@@
@@@@@@@@@@@@   &&&&/**/&&&&         &&&&&&&*****/&&&&&&         &&&&/**/&&&&    @@@@@@@@@@@
@@@@@@@@@@@@   &&&&/**/&&&&         &&&&&&&%%#%%%&&&&&&         &&&&/**/&%&&    @@@@@@@@@@@
@@@@@@@@@@@@   &&&%&&&&&&&&         &%%&&&&&&&&&&&&&&&&         &&&&&&&&&&&&    @@@@@@@@@@@
@@@@@@@@@@@@ %%%%%%%%%%%%%%%%       &&&&&&&&&&&&&&&&&&&       %%%%%%%%%%%%%%%%% @@@@@@@@@@@
@@@@@@@@@@@@ %%%%%%%%%%%%%%%%       &&&&&&&&&&&&&&&&&&&       %%%%%%%%%%%%%%%%% @@@@@@@@@@@
@@@@@@@@@@@@ ################       &&&&&&&&%%%&&&&&&&&       ################  @@@@@@@@@@@
@@@@@@@@@@@@  &&&&&&&&&&&&&&        &&&&&&&&&&&&&&&&&&&        &&&&&&&&&&&&&&   @@@@@@@@@@@
@@@@@@@@@@@@  &&&&&/**//&&&&%% %%%%%%&%%&%%&&%%&%%&%%&%%%%%% %%&&&&//**/&&&&&   @@@@@@@@@@@
@@@@@@@@@@@@  &&&&/*****&&&&%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%%&&&&*****/&&&&   @@@@@@@@@@@
@@@@@@@@@@@@  &&&&/*****&&&####################################&&&&*****/&&&&   @@@@@@@@@@@
@@@@@@@       &&&&/*****&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&*****/&&&&       @@@@@@@
@@@@@@@       &&&&%#%%%#%&&&&&&***&&&&&&&######%&&&&&&&/**/&&&&&%#%%%%%&&&&         @@@@@@@
@@@@@@@       &&&&&&%%%&&&&&&&&***&&&&####(((#####&&&&&/**/&&&&&&&&%%&&&&&&         @@@@@@@
@@@@@@@       &&&&&&&&&&&&&&&&&&&&&&##*((*(((*((*###&&&&&&&&&&&&&&&&&&&&%%&         @@@@@@@
@@@@@@@       &&&%%&&&&&&&&&&&&&&&&##(*((*(((*((*((##&&&&&&&&&&&&&&&&&&&&&&         @@@@@@@
@@@@@@@       &&&&&&&&&&&&&&&&&&&&&#((*((*(((*((*((##&&&&&&&&&&&%%&&&&&&&&&         @@@@@@@
@@@@@@@       &&&&&&&&&&&&&&%&&&&&&&((*((*(((*((*((&&&&&&&&&&&&&&&&&&&&&&&&         @@@@@@@
@@@@@@@     //&&&&&&&&&&%%&&%&&&&&##((*((*(((*((*((###&&&&&&&&&&&&&&&&&&&&&//       @@@@@@@
@@@@@@@    ///&&&&%%%%%%&&&&%&&&&&##((*((*(((*((*((###&&&&&&&&&&&%%%%%%&&&&///      @@@@@@@
@@    ////////&&%%%%%%%%%%%&%&%%&&&&((*((*(((*((*((&&&&&&&&&&&%%%%%%%%%%%&&////////      @@
@@    //////%%%%%%%%%%%%%%%&%&&&&&##((*((*(((*((*((###&&&&&&&&%%%%%%%%%%%%%%%//////      @@
@@///////%%%%%%%%%%%%%%%%%%%%%%%&&##((*((*(((*((*((###&&&%%%%%%%%%%%%%%%%%%%%%%%/////////@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@")
                Console.WriteLine("")
                Console.Write("Welcome to Town Builder Quest! In this you will be in charge of managing a town and building up your empire!")
                Console.WriteLine("")
                Console.Write("Please type N for Normal. And H for Hard.")
                Console.WriteLine("")
                str_Mode = Console.ReadLine.ToUpper
                ' Repeats until one of the three accepted modes is typed; after more than four
                ' retries the message turns impatient. int_EnteredAmount is not reset here, but
                ' TakeInput clears it later.
                While str_Mode <> "N" And str_Mode <> "H" And str_Mode <> "DEBUG_TEST"
                    If int_EnteredAmount > 4 Then
                        Console.WriteLine("You're trying my patience m'lord....")
                    Else
                        Console.WriteLine("Please make sure you're typing N or H.")
                    End If
                    str_Mode = Console.ReadLine.ToUpper
                    int_EnteredAmount += 1
                End While

                ' Normal gives 2000 gold and 7 villagers starting in week 0. Hard gives 1000 gold
                ' and 5 villagers starting in week 1, so night events can strike on the first
                ' turn. DEBUG_TEST gives large gold and ten of four building types.
                If str_Mode = "N" Then
                    int_money = 2000
                    ary_RoleList(0) = 7 'Backup plan to ensure that the game works as intended.
                Else
                    If str_Mode = "H" Then
                        int_money = 1000
                        ary_RoleList(0) = 5
                        int_Week = 1
                    Else
                        'This is just a test mode for me.
                        int_money = 1000000
                        ary_RoleList(0) = 100
                        int_Farms = 10
                        int_GuardPosts = 10
                        int_Schools = 10
                        int_Taverns = 10
                    End If
                End If

                Console.WriteLine("")
                Console.WriteLine("Welcome... to Town Builder!")
                Console.WriteLine("")
                Console.Write("You have just conquered this small town. A worthy place to start your empire. Tell me King, what is your name?")
                Console.WriteLine("")
                str_Name = Console.ReadLine
                Console.Write("Hello " & str_Name & " welcome to your new village.")
                Console.WriteLine("")
                Console.WriteLine("What will you call this new land?")
                str_TownName = Console.ReadLine
                ' The comparison is case-sensitive, so the remark appears only when the town name
                ' is typed exactly like the player name.
                If str_TownName = str_Name Then
                    Console.WriteLine(str_TownName & "..... is your town name too?")
                    Console.WriteLine("A bit narcissistic aren't we m'lord?")
                Else
                    Console.WriteLine("")
                    Randomize()
                    ' Rnd returns a value from 0 up to but not including 1, so Math.Round(1 *
                    ' Rnd()) is 0 or 1 and the roll is 1 or 2.
                    int_RandomEvent = Math.Round(1 * Rnd()) + 1
                    If int_RandomEvent = 1 Then
                        Console.Write(str_TownName & ".... not the name I would have chosen m'lord.")
                    ElseIf int_RandomEvent = 2 Then
                        Console.WriteLine("An admiral name for this village.")
                    Else
                        Console.WriteLine("Let’s get started, shall we?")
                    End If
                End If


                ' Console.Read returns only after Enter is pressed, so each of these calls pauses
                ' between story screens.
                Console.Read()
                Console.Clear()
                Console.WriteLine("I will present you with the tools build up your town. Good Luck!")
                Console.WriteLine("")

                Console.Read()

                Do
                    ' The villager count passed here adds up all seven slots, including the
                    ' homeless in slot 4.
                    ConsoleTownBuildGui(int_money, str_TownName, str_Name, ary_RoleList(1) + ary_RoleList(0) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(4) + ary_RoleList(5) + ary_RoleList(6))
                    ' TakeInput leaves a whole number from 1 to 6 in dec_selection. Every menu
                    ' branch below ends with Continue Do, which redraws this screen and asks
                    ' again, so only choice 6 leaves the While and reaches the turn-end code.
                    TakeInput(6)
                    While dec_selection <> 6
                        Console.WriteLine(dec_selection)
                        'This whole bulk is the buy menu.
                        '_________________________________________________________________________________

                        If dec_selection = 1 Then
                            ' Clears the main-menu choice before the buy loop, which runs until
                            ' TakeInput returns 8 (Leave).
                            dec_selection = 0
                            While dec_selection <> 8
                                Console.Clear()
                                Console.ForegroundColor = ConsoleColor.DarkBlue
                                Console.WriteLine("Welcome to the buy menu. Select something m'lord!")
                                Console.ForegroundColor = ConsoleColor.Yellow
                                Console.WriteLine("Gold : " & int_money)
                                Console.ForegroundColor = ConsoleColor.White
                                Console.WriteLine("")
                                Console.WriteLine("1. Tavern $200 - Produces 1 Villager every week.")
                                Console.WriteLine("2. Coal Mine $150 - Produces 50 Gold Per Coal Miner (4 Max)")
                                Console.WriteLine("3. Barracks $250 - Gives the Town 1 Defense per Defender (3 Max)")
                                Console.WriteLine("4. Farm $200 - Allows more villagers to live in your town for every farmer. (5 max)")
                                Console.WriteLine("5. School $" & (int_Schools + 1) * 350 & " - Allows scholars to invest time in research. (25 Max).")
                                Console.WriteLine("6. Host an event - Can cost anywhere from $100 to $500. The price is random. Increases morale.")
                                Console.WriteLine("7. Circus $350 - Passively increase morale every day for every preformer you add. (2 Max)")
                                Console.WriteLine("8. Leave")
                                ' After this TakeInput, each BuyBuildings call below acts only
                                ' when dec_selection equals its first argument; the others just
                                ' give back the count they were passed. This is why each call must
                                ' be followed at once by copying int_FunctionResult into its own
                                ' count.
                                TakeInput(8)

                                BuyBuildings(1, int_Taverns, 200)
                                int_Taverns = int_FunctionResult

                                BuyBuildings(2, int_CoalMines, 150)
                                int_CoalMines = int_FunctionResult

                                BuyBuildings(3, int_GuardPosts, 250)
                                int_GuardPosts = int_FunctionResult

                                BuyBuildings(4, int_Farms, 200)
                                int_Farms = int_FunctionResult

                                ' The unit price is fixed by the count before buying, so a batch
                                ' is charged at one price: with 1 school owned, buying 2 costs 2 *
                                ' 700 = 1400.
                                BuyBuildings(5, int_Schools, ((int_Schools + 1) * 350))
                                int_Schools = int_FunctionResult

                                ' Buy item 7 is the circus, but its count is kept in int_Tents,
                                ' the same count that the sell menu and the performer limit use.
                                BuyBuildings(7, int_Tents, 350)
                                int_Tents = int_FunctionResult

                                If dec_selection = 6 Then
                                    ' Refuses to host when the weekly limit has run down below 4
                                    ' or when gold is under 300.
                                    If int_joustUpper < 4 Or int_money < 300 Then
                                        Console.WriteLine("M'lord, its in your best intrest not to host anymore until later.")
                                        Console.Read()
                                    Else
                                        Console.WriteLine("You decide to host an event.")
                                        Console.ReadLine()

                                        Randomize()
                                        ' Math.Floor(399 * Rnd()) is 0 to 398, so the event costs
                                        ' 100 to 498 gold, and this is taken before the outcome is
                                        ' known.
                                        int_RandomEvent = Math.Floor(399 * Rnd()) + 100
                                        int_money = int_money - int_RandomEvent

                                        Randomize()
                                        ' The outcome roll runs from 1 to int_joustUpper - 2. At
                                        ' the weekly start value of 10 it is 1 to 8, so 1 halves
                                        ' morale, 8 doubles it and the rest multiply it by 1.25.
                                        ' After one event the range is 1 to 7, so a doubling is no
                                        ' longer possible, and at 4 the roll is 1 or 2, which
                                        ' halves morale half of the time.
                                        int_RandomEvent = Math.Floor((int_joustUpper - 2) * Rnd()) + 1

                                        If int_RandomEvent = 1 Then
                                            Console.WriteLine("The event went horrible! You have only angered the people.")
                                            ' Morale is not capped in this menu; it can exceed 100
                                            ' until the turn end caps it.
                                            int_Morale = int_Morale / 2
                                        ElseIf int_RandomEvent >= 8 Then
                                            Console.WriteLine("The event went spectacular m'lord! The people have been greatly satisfied!")
                                            int_Morale = int_Morale * 2
                                        Else
                                            Console.WriteLine("The event went well! You have shown them much respect!")
                                            int_Morale = int_Morale * 1.25
                                        End If

                                        Console.ReadLine()

                                        int_joustUpper -= 1
                                    End If
                                End If
                            End While
                        End If

                        '_________________________________________________________________________________


                        'This whole bulk is the sell menu.

                        '_________________________________________________________________________________
                        If dec_selection = 2 Then
                            ' dec_selection still holds 2 from the main menu, so the loop is
                            ' entered and TakeInput replaces it before any sell handler runs; 7
                            ' leaves.
                            While dec_selection <> 7
                                Console.Clear()
                                Console.ForegroundColor = ConsoleColor.Yellow
                                Console.WriteLine("Welcome to the sell menu. Where you can sell buildings m'lord!")
                                Console.ForegroundColor = ConsoleColor.White
                                Console.WriteLine("")
                                Console.WriteLine("")
                                Console.WriteLine("1. Sell Taverns. $180")
                                Console.WriteLine("2. Sell Coal Mines. $135")
                                Console.WriteLine("3. Sell Barracks. $225")
                                Console.WriteLine("4. Sell Farms. $180")
                                Console.WriteLine("5. Sell Schools. $200")
                                Console.WriteLine("6. Sell Tents. $315")
                                Console.WriteLine("7. Leave")
                                TakeInput(7)

                                ' The arguments are the menu number, ExcludeArray (1 skips the
                                ' worker adjustment, which taverns need because they have no
                                ' workers), the role slot, the current count, the workers allowed
                                ' per building and the refund per building.
                                SellBuildings(1, 1, 0, int_Taverns, 0, 180)
                                int_Taverns = int_FunctionResult

                                ' For example, selling 1 of 2 coal mines with 6 miners leaves room
                                ' for 1 * 4 = 4 miners, so 2 miners go back to unassigned and 135
                                ' gold is added.
                                SellBuildings(2, 0, 1, int_CoalMines, 4, 135)
                                int_CoalMines = int_FunctionResult

                                SellBuildings(3, 0, 2, int_GuardPosts, 3, 225)
                                int_GuardPosts = int_FunctionResult

                                SellBuildings(4, 0, 3, int_Farms, 5, 180)
                                int_Farms = int_FunctionResult

                                ' Schools refund a flat 200 each, whatever price was paid for
                                ' them.
                                SellBuildings(5, 0, 5, int_Schools, 25, 200)
                                int_Schools = int_FunctionResult

                                SellBuildings(6, 0, 6, int_Tents, 2, 315)
                                int_Tents = int_FunctionResult

                            End While
                        End If
                        '__________________________________________________________________________________


                        '_________________________________________________________________________________
                        'This whole thing displays the town stats and their info.
                        If dec_selection = 3 Then
                            Console.Clear()
                            'I have this here in case the player want to go check the town stats mid game.
                            Console.ForegroundColor = ConsoleColor.DarkRed
                            Console.WriteLine("These are the current stats for your village m'lord!")
                            Console.ForegroundColor = ConsoleColor.Blue
                            Console.WriteLine("Research : " & int_Research)
                            Console.ForegroundColor = ConsoleColor.White
                            Console.WriteLine("Taverns : " & int_Taverns)
                            ' The role slots shown here match the buildings: 1 miners, 2 guards, 3
                            ' farmers, 5 scholars and 6 performers.
                            Console.WriteLine("Coal Mines : " & int_CoalMines & ". You have " & ary_RoleList(1) & " villagers assigned to them.")
                            Console.WriteLine("Barracks : " & int_GuardPosts & ". You have " & ary_RoleList(2) & " villagers assigned to them.")
                            Console.WriteLine("Farms : " & int_Farms & ". You have " & ary_RoleList(3) & " villagers assigned to them.")
                            Console.WriteLine("Schools : " & int_Schools & ". You have " & ary_RoleList(5) & " villagers assigned to them.")
                            Console.WriteLine("Tents : " & int_Tents & ". You have " & ary_RoleList(6) & " villagers assigned to them.")
                            Console.ForegroundColor = ConsoleColor.Yellow
                            Console.WriteLine("Gold : " & int_money)
                            Console.ForegroundColor = ConsoleColor.Cyan
                            ' In VB + binds tighter than &, so both sums are computed before they
                            ' are joined into the text. The limit is farmers * 2 + 7, for example
                            ' 13 with 3 farmers.
                            Console.WriteLine("Total Villagers : " & ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(4) + ary_RoleList(5) + ary_RoleList(6) & "/" & ary_RoleList(3) * 2 + 7)
                            Console.ForegroundColor = ConsoleColor.DarkRed
                            Console.WriteLine("Total Homeless : " & ary_RoleList(4))
                            Console.ForegroundColor = ConsoleColor.White
                            Console.WriteLine("")
                            Console.WriteLine("Press any key to go back.")
                            Console.Read()
                        End If

                        '_________________________________________________________________________________

                        '_________________________________________________________________________________


                        'This whole bulk is the assign roles menu
                        If dec_selection = 4 Then
                            ' Cleared so the 4 from the main menu cannot match an AssignRoles
                            ' handler before the player chooses.
                            dec_selection = 0
                            While dec_selection <> 6
                                Console.Clear()
                                Console.ForegroundColor = ConsoleColor.DarkBlue
                                Console.WriteLine("Here is where you can (un)assign different roles m'lord.")
                                Console.ForegroundColor = ConsoleColor.White
                                Console.WriteLine("")
                                Console.WriteLine("You have " & ary_RoleList(0) & " unassigned villagers.")
                                Console.WriteLine("You have " & ary_RoleList(4) & " homeless villagers.")
                                ' Each displayed limit is the building count times the workers per
                                ' building: mines 4, barracks 3, farms 5, schools 25, tents 2.
                                Console.WriteLine("1. Assign Coal miners : " & ary_RoleList(1) & " / " & int_CoalMines * 4)
                                Console.WriteLine("2. Assign Guardsman : " & ary_RoleList(2) & " / " & int_GuardPosts * 3)
                                Console.WriteLine("3. Assign Farmers : " & ary_RoleList(3) & " / " & int_Farms * 5)
                                Console.WriteLine("4. Assign Scholars : " & ary_RoleList(5) & " / " & int_Schools * 25)
                                Console.WriteLine("5. Assign Preformers : " & ary_RoleList(6) & " / " & int_Tents * 2)
                                Console.WriteLine("6. Leave")
                                ' After this TakeInput, only the AssignRoles call whose first
                                ' argument matches does any work. It sets dec_selection back to 0,
                                ' so the later calls in the same pass skip and the While repeats,
                                ' because 0 is not 6.
                                TakeInput(6)

                                AssignRoles(1, 1, int_CoalMines, 4, 0)
                                AssignRoles(2, 2, int_GuardPosts, 3, 0)
                                AssignRoles(3, 3, int_Farms, 5, 0)
                                ' Scholars are passed 1 for unasignable, so the player cannot
                                ' unassign them here; the week end moves them all back to
                                ' unassigned instead.
                                AssignRoles(4, 5, int_Schools, 25, 1)
                                AssignRoles(5, 6, int_Tents, 2, 0)
                            End While
                            ' Returns to the main screen instead of falling into the research
                            ' check below.
                            Continue Do
                        End If
                        '_________________________________________________________________________________

                        'Research menu
                        If dec_selection = 5 Then
                            dec_selection = 0
                            While dec_selection <> 6
                                Console.Clear()
                                Console.ForegroundColor = ConsoleColor.DarkBlue
                                Console.WriteLine("What would you like to research m'lord?")
                                Console.ForegroundColor = ConsoleColor.Cyan
                                Console.WriteLine("You have " & int_Research & " research m'lord.")
                                Console.ForegroundColor = ConsoleColor.White
                                Console.WriteLine("")

                                ' Each label shows the offer text while its flag is 0 and the
                                ' unlocked name once it is 1.
                                CreateResearchLabel(0, "1. Invest in Taverns. 350 Research. Allows them to produce two people per week.", "BETTER TAVERNS")
                                CreateResearchLabel(1, "2. Invest in Coal Mines. 425 Research. Doubles the amount of gold produced.", "BETTER MINES")
                                CreateResearchLabel(2, "3. Invest in Barracks. 150 Research. Boosts your town defense by 1", "BETTER BARRACKS")
                                CreateResearchLabel(3, "4. Invest in Schools. 75 Research. Doubles your researchs points by person", "BETTER SCHOOLS")
                                CreateResearchLabel(4, "5. Invest in Religion. 500 Research. Doubles your Score Value", "BETTER SCORE")

                                Console.WriteLine("6. Leave")
                                TakeInput(6)

                                ' Each research item checks that enough points remain, sets its
                                ' flag to 1 and subtracts its cost. The comparisons are late bound
                                ' because int_Research is an Object.
                                If dec_selection = 1 Then
                                    If int_Research >= 350 Then
                                        Console.WriteLine("Great investment m'lord.")
                                        ary_Unlockables(0) = 1
                                        int_Research -= 350
                                    Else
                                        Console.WriteLine("Not enough research points m'lord.")
                                        Console.Read()
                                    End If
                                End If


                                If dec_selection = 2 Then
                                    If int_Research >= 425 Then
                                        Console.WriteLine("Great investment m'lord.")
                                        ary_Unlockables(1) = 1
                                        int_Research -= 425
                                    Else
                                        Console.WriteLine("Not enough research points m'lord.")
                                        Console.Read()
                                    End If
                                End If


                                If dec_selection = 3 Then
                                    If int_Research >= 150 Then
                                        Console.WriteLine("Great investment m'lord.")
                                        ary_Unlockables(2) = 1
                                        int_Research -= 150
                                    Else
                                        Console.WriteLine("Not enough research points m'lord.")
                                        Console.Read()
                                    End If
                                End If


                                If dec_selection = 4 Then
                                    If int_Research >= 75 Then
                                        Console.WriteLine("Great investment m'lord.")
                                        ary_Unlockables(3) = 1
                                        int_Research -= 75
                                    Else
                                        Console.WriteLine("Not enough research points m'lord.")
                                        Console.Read()
                                    End If
                                End If


                                If dec_selection = 5 Then
                                    If int_Research >= 500 Then
                                        Console.WriteLine("Great investment m'lord.")
                                        ary_Unlockables(4) = 1
                                        int_Research -= 500
                                    Else
                                        Console.WriteLine("Not enough research points m'lord.")
                                        Console.Read()
                                    End If
                                End If
                            End While
                        End If

                        ' Every path through the While reaches this line unless 6 was chosen, so
                        ' the While never loops a second time; Continue Do redraws the main screen
                        ' for the next choice.
                        Continue Do
                        '_________________________________________________________________________________

                    End While

                    '_________________________________________________________________________________


                    '_________________________________________________________________________________
                    '_________________________________________________________________________________

                    'This is the end turn portion of the code, change the amount of stuff, when needed here.
                    'This will calculate everything here basically.
                    int_Morale -= ((ary_RoleList(4) + (int_CoalMines / 2)) - (ary_RoleList(6)))
                    ' The line above lowers morale by the homeless count plus half the coal mines,
                    ' minus the performers. For example, 2 homeless, 4 mines and 1 performer give
                    ' 100 - (2 + 2 - 1) = 97. A result below 10 ends the game.
                    If int_Morale < 10 Then
                        Endgame(6)
                    End If
                    If int_Morale > 100 Then
                        ' Taking away the excess sets morale to exactly 100.
                        int_Morale -= int_Morale - 100
                    End If

                    Randomize()
                    ' The night roll is 1 to 98; the event checks further down pick their event by
                    ' ranges of this value.
                    int_RandomEvent = Math.Floor(98 * Rnd()) + 1

                    ' Housing holds farmers * 2 + 7 villagers, and the homeless do not count
                    ' against it. When it is exceeded, the loops move villagers one at a time into
                    ' slot 4, taking from unassigned, then miners, guards, performers and
                    ' scholars, until the count fits. For example, with 2 farmers the limit is 11.
                    If ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3)) Then
                        While ary_RoleList(0) <> 0 And ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6))
                            ary_RoleList(0) -= 1
                            ary_RoleList(4) += 1

                        End While
                        While ary_RoleList(1) <> 0 And ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6))
                            ary_RoleList(1) -= 1
                            ary_RoleList(4) += 1

                        End While
                        While ary_RoleList(2) <> 0 And ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6))
                            ary_RoleList(2) -= 1
                            ary_RoleList(4) += 1

                        End While
                        While ary_RoleList(6) <> 0 And ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6))
                            ary_RoleList(6) -= 1
                            ary_RoleList(4) += 1

                        End While
                        While ary_RoleList(5) <> 0 And ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6))
                            ary_RoleList(5) -= 1
                            ary_RoleList(4) += 1

                        End While
                        While ary_RoleList(3) <> 0 And ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6))
                            ary_RoleList(5) -= 1
                            ary_RoleList(4) += 1
                        End While
                        ' If the loops could not bring the count under the housing limit, the game
                        ' ends with reason 1.
                        If ((ary_RoleList(3) * 2) + 7) < (ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6)) Then
                            Endgame(1)
                        End If
                    End If

                    ' Income is 50 gold per miner (100 once the mine research is bought), minus 15
                    ' upkeep for each villager in slots 0 to 4 and 30 for each scholar and
                    ' performer. For example, 4 miners and 3 unassigned give 200 - 7 * 15 = 95.
                    int_money = int_money + (((ary_RoleList(1) * 50 * (ary_Unlockables(1) + 1)) - ((ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(4)) * 15 + ((ary_RoleList(5) + ary_RoleList(6)) * 30))))
                    int_Day += 1
                    ' Four points per scholar, doubled by the school research. For example, 5
                    ' scholars with that research give 5 * 4 * 2 = 40, which the week end doubles
                    ' again to 80 if int_doubleResearch is 1. Only the scholars present on the
                    ' last turn of the week count.
                    int_WeeklyResearch = ary_RoleList(5) * 4 * (ary_Unlockables(3) + 1)

                    ' The day counter reaches 7 on every sixth turn end, which marks the end of a
                    ' week.
                    If int_Day Mod 7 = 0 Then
                        If ary_RoleList(5) > 0 Then
                            int_Research += (int_WeeklyResearch * (int_doubleResearch + 1))
                        End If

                        ' All scholars go back to unassigned each week, so they must be reassigned
                        ' every week to keep earning research.
                        ary_RoleList(0) = ary_RoleList(5) + ary_RoleList(0)
                        ary_RoleList(5) = 0
                        int_WeeklyResearch = 0
                        int_doubleResearch = 0
                        int_Day = 1
                        int_Week += 1
                        ' Taverns add villagers straight to unassigned. For example, 3 taverns
                        ' with the tavern research add 6.
                        ary_RoleList(0) = ary_RoleList(0) + (int_Taverns * (ary_Unlockables(0) + 1))
                        int_joustUpper = 10 'Which allows the player to have one daily joust.

                    End If

                    'Random Events Pool Here

                    'This is the showcase of the fun bad stuff.
                    'Random Negative Events________________________________________________________________
                    If (int_RandomEvent <= 50 And int_RandomEvent >= 1) Or int_Week = 0 Then
                        Console.WriteLine("The night passes peacefully...")
                        Console.Read()
                    End If

                    If int_Week > 0 Then
                        ' Only a roll of exactly 51 can burn the books; it halves research when
                        ' morale is under 95 and is peaceful otherwise.
                        If int_RandomEvent <= 51 And int_RandomEvent >= 51 Then
                            If int_Morale < 95 Then
                                Console.WriteLine("Another town has burned down your books during the night. Luckily the schools and scholars remained unharmed.")
                                Console.Read()

                                int_Research = int_Research / 2 'This will take away research if the night event happens(Town's on fire)

                            ElseIf int_Morale >= 95 Then
                                Console.WriteLine("The night passes peacefully....")
                                Console.Read()
                            End If
                        End If

                        ' An attack needs a roll of 50 to 60. With morale at 80 or below it costs
                        ' 1 to 3 guards; above 80, Math.Floor(0 * Rnd()) is always 0, so it costs
                        ' exactly one guard. Guards left at or below zero end the game.
                        If int_RandomEvent <= 60 And int_RandomEvent >= 50 Then
                            If int_Morale <= 80 Then
                                Console.WriteLine("A local group of villagers have tried to attack you during the night.")
                                Console.Read()
                                'This variable is used to tell how many attackers
                                Randomize()
                                int_RandomEvent = Math.Floor(3 * Rnd()) + 1
                                ary_RoleList(2) -= int_RandomEvent
                                If ary_RoleList(2) <= 0 Then
                                    'Forces endgame here.
                                    Endgame(3)
                                Else
                                    Console.WriteLine("You were able to defend them off due to your barracks.")
                                    Console.Read()
                                End If
                            ElseIf int_Morale > 80 Then
                                Console.WriteLine("A mad man has tried to attack you during the night.")
                                Console.Read()

                                Randomize()
                                int_RandomEvent = Math.Floor(0 * Rnd()) + 1
                                ary_RoleList(2) -= int_RandomEvent
                                If ary_RoleList(2) <= 0 Then
                                    'End game is forced here
                                    Endgame(3)
                                Else
                                    Console.WriteLine("You were able to defend them off due to your barracks.")
                                    Console.Read()
                                End If
                            End If
                        End If

                        ' An uprising (61 to 63) costs 2 to 7 guards; here only a negative guard
                        ' count ends the game, so exactly zero survives. On survival, 1 or 2
                        ' miners and farmers and 2 unassigned villagers are lost, and each slot is
                        ' clamped at zero.
                        If int_RandomEvent <= 63 And int_RandomEvent >= 61 Then
                            Console.WriteLine("A collective uprising has happened across the town.")
                            Console.Read()

                            'This variable is used to tell how many attackers
                            Randomize()
                            int_RandomEvent = Math.Floor(6 * Rnd()) + 2
                            ary_RoleList(2) -= int_RandomEvent
                            If ary_RoleList(2) < 0 Then
                                'Forces endgame here.
                                Endgame(3)
                            Else
                                Console.WriteLine("You were able to defend them off due to your barracks. But the losses of other men have greatly affected you...")

                                Randomize()
                                int_RandomEvent = Math.Floor(2 * Rnd()) + 1
                                ary_RoleList(1) -= int_RandomEvent
                                ary_RoleList(3) -= int_RandomEvent
                                ary_RoleList(0) -= 2
                                If ary_RoleList(3) < 0 Then
                                    ary_RoleList(3) = 0
                                End If
                                If ary_RoleList(1) < 0 Then
                                    ary_RoleList(1) = 0
                                End If
                                If ary_RoleList(0) < 0 Then
                                    ary_RoleList(0) = 0
                                End If
                                Console.Read()
                            End If
                        End If


                        'Random Positive Events________________________________________________________________

                        If int_RandomEvent <= 75 And int_RandomEvent >= 64 Then
                            ' Rolls 64 to 75 set the flag that doubles this week's research when
                            ' the week ends.
                            Console.WriteLine("Any studying done by scholars will be doubled for the week.")
                            Console.Read()
                            int_doubleResearch = 1

                        End If

                        If int_RandomEvent <= 84 And int_RandomEvent >= 76 Then
                            Randomize()
                            ' Rolls 76 to 84 take a 1 to 3 sub-roll that is used only when morale
                            ' is at least 75: 1 gives 50 to 248 gold, 2 raises morale by a quarter
                            ' capped at 100, and 3 adds villagers.
                            int_RandomEvent = Math.Floor(3 * Rnd()) + 1
                            If int_Morale >= 75 Then
                                If int_RandomEvent = 1 Then 'This makes the player money
                                    Console.WriteLine("A local philanthropist gives you a gift of gold...")
                                    Randomize()
                                    int_RandomEvent = Math.Floor(199 * Rnd()) + 50
                                    int_money += int_RandomEvent

                                ElseIf int_RandomEvent = 2 Then 'rasises morale
                                    Console.WriteLine("A festival is held in your honor. Spirits are lifted m'lord!")
                                    int_Morale = (int_Morale * 0.25) + int_Morale
                                    If int_Morale > 100 Then
                                        int_Morale -= int_Morale - 100
                                    End If
                                Else
                                    Console.WriteLine("A caravan drops of nearby townspeople. We have many more villagers!")
                                    Randomize()
                                    ' Math.Floor(1 * Rnd()) is always 0, so the caravan always
                                    ' adds 2 unassigned villagers.
                                    int_RandomEvent = Math.Floor(1 * Rnd()) + 2
                                    ary_RoleList(0) += int_RandomEvent
                                End If
                                Console.Read()


                            ElseIf int_Morale < 75 And int_Morale > 25 Then
                                ' Middle morale, above 25 and below 75, turns this event into a
                                ' quiet night.
                                Console.WriteLine("The night passes peacefully....")
                            Else
                                Console.WriteLine("Some bad event should happen here. YOU SHOULDNT SEE THIS")
                            End If
                        End If

                        ' The roll tops out at 98, so this range covers 85 to 98. Help needs at
                        ' least one homeless villager and morale of 50 or more.
                        If int_RandomEvent <= 100 And int_RandomEvent >= 85 Then
                            If ary_RoleList(4) > 0 And int_Morale >= 50 Then
                                Console.WriteLine("Some of the citizens have brought it upon themselves to help out the homeless.")

                                Randomize()
                                ' This removes 1 to 3 homeless, but no more than there are.
                                int_RandomEvent = Math.Floor(3 * Rnd()) + 1
                                ' The helped homeless leave slot 4 without joining any other slot,
                                ' so the town's total shrinks.
                                ary_RoleList(4) -= int_RandomEvent
                                If ary_RoleList(4) < 0 Then
                                    ary_RoleList(4) = 0
                                End If
                                Console.Read()
                            Else
                                Console.WriteLine("The night passes peacefully....")
                                Console.Read()
                            End If

                        End If
                    End If

                    ' The homeless are compared with slots 0 to 3 only, leaving out scholars and
                    ' performers. For example, 5 homeless against 4 villagers in those slots ends
                    ' the game with reason 4.
                    If ary_RoleList(4) > ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) Then
                        Endgame(4)
                    End If

                    ' Checked after this turn's income, so one turn ending at 0 gold or less ends
                    ' the game.
                    If Not int_money > 0 Then
                        Endgame(2)
                    End If

                    ' Only slots 0 to 3 count here, so a town with just scholars, performers or
                    ' homeless still ends with reason 5.
                    If Not ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) > 0 Then
                        Endgame(5)
                    End If


                Loop
            End If

            ' The Do loop above has no exit; a game ends only through Endgame, which ends the
            ' process. So only answers other than Y or YES reach here, and any answer but INFO quits.
            If str_Selection <> "INFO" Then
                Exit While
            End If

            Console.Clear()

            Console.WriteLine(" Current Version : 0.0.6 Alpha Build")
            Console.WriteLine(" Biggest Feature : Morale - Shows average happiness of your town")
            Console.WriteLine("")
            Console.WriteLine("Smaller Features Include...")
            Console.WriteLine("New Buildings")
            Console.WriteLine("More Events")
            Console.WriteLine("GUI Tweaks")
            Console.WriteLine("Bug Fixes")
            Console.WriteLine("ETC")
            Console.WriteLine("")
            Console.WriteLine("Roadmap")
            Console.WriteLine("Version 0.0.7")
            Console.WriteLine("Battles between different towns")
            Console.WriteLine("More Events")
            Console.WriteLine("")
            Console.WriteLine("Version 0.0.8")
            Console.WriteLine("Trading between towns.")
            Console.WriteLine("Basically town between town interactivity")
            Console.WriteLine("0.0.9")
            Console.WriteLine("Managing more towns.")
            Console.WriteLine("Save Features")
            Console.WriteLine("Webhost Version")
            Console.WriteLine("")
            Console.WriteLine("0.1.0 and Above")
            Console.WriteLine("Porting to C or Java")
            Console.WriteLine("Multiplayer")
            Console.WriteLine("")
            Console.WriteLine("")

            Console.WriteLine("Press enter to go back.")
            Console.ReadLine()

        End While


        ' Reached only after a non-INFO answer at the start menu; after the farewell it waits for
        ' Enter and then ends the process.
        Delay(350)
        Console.BackgroundColor = ConsoleColor.Black
        Console.WriteLine("Okay")
        Delay(450)
        Console.Clear()
        Delay(350)
        Console.WriteLine("Press any enter to quit.")


        Console.ReadLine()
        End

    End Sub

    ''' <summary>
    ''' Reason picks the loss message: 1 overcrowding, 2 no gold, 3 lost attack, 4 too many
    ''' homeless, 5 no villagers, 6 low morale. It then prints the score and ends the process with
    ''' End, so it never returns to the caller.
    ''' </summary>
    Public Function Endgame(Reason As Integer)
        ' These colours stay set for the rest of the run, since the process ends at the bottom of
        ' Endgame.
        Console.BackgroundColor = ConsoleColor.Red
        Console.ForegroundColor = ConsoleColor.White

        ' Exactly one of the six reason blocks matches; each clears the screen, prints its cause
        ' and waits for Enter before the score.
        If Reason = 1 Then 'When the farmers have less than villages
            Console.Clear()
            Console.WriteLine("Due to poor management of farms. When the farmers started to become homeless, they rebelled. You have been overthrown.")
            Console.WriteLine("The End")
            Console.Read()
        End If

        'This happens when you go broke.
        If Reason = 2 Then
            Console.Clear()
            Console.WriteLine("Due to poor management of money, the villagers have seized the opportunity to dethrone you.")
            Console.WriteLine("The End")
            Console.Read()
        End If

        'This happens when you get attacked and lose.
        If Reason = 3 Then
            Console.Clear()
            Console.WriteLine("The attackers have won... You have been executed.")
            Console.WriteLine("The End")
            Console.Read()

        End If

        'This happens when you have too many homeless
        If Reason = 4 Then
            Console.Clear()
            Console.WriteLine("Due to the amount of Homeless, the villagers have petitioned for a change. The protests got so large that eventually you were dethroned.")
            Console.WriteLine("The End")
            Console.Read()
        End If

        'This happens when you have no villages
        If Reason = 5 Then
            Console.Clear()
            Console.WriteLine("There is nobody left... You have no subjects to rule...")
            Console.WriteLine("The End")
            Console.Read()
        End If

        'This happens when you go on your villigers.
        If Reason = 6 Then
            Console.Clear()
            Console.WriteLine("The people are fed up with your rule. You have been dethroned.")
            Console.WriteLine("The End")
            Console.Read()
        End If
        Console.WriteLine("")

        ' The score is day + week * 7 + ((housed minus homeless) / (gold / 50 + 1)) * (morale /
        ' 100), so more gold shrinks the villager part. For example, day 3, week 2, 10 villagers,
        ' 0 homeless, 0 gold and morale 50 give 3 + 14 + 10 * 0.5 = 22.
        Int_Score = int_Day + (int_Week * 7) + (((ary_RoleList(1) + ary_RoleList(0) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(6) + ary_RoleList(5) - ary_RoleList(4)) / ((int_money / 50) + 1)) * (int_Morale / 100))
        ' Continuing the example, Normal gives 22 * 0.75 = 16.5, stored as 16 because VB rounds
        ' half to even; Hard or DEBUG_TEST give 27.5, stored as 28.
        If str_Mode = "N" Then
            Int_Score = Int_Score * 0.75
        Else
            Int_Score = Int_Score * 1.25

        End If
        ' The score research flag doubles the result when it is set.
        Int_Score = Int_Score * (ary_Unlockables(4) + 1)

        Console.WriteLine("Your final score is " & Int_Score)
        Console.Read()
        Console.WriteLine("")


        Console.Write("                       @@@@@@@@@@@@@                       
                   @@@@@@@@@@@@@@@@@@@@@                   
                @@@@@@@@@@@@@@@@@@@@@@@@@@@                
              @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@              
            @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@            
           @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@%           
           @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@           
            @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@            
            @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@            
            @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@            
            @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@            
  @@@        @@@@@@/@@@@@@@@@@@@@@@@@@@(@@@@@@        @@@  
@@@@@        @@@          @@@@@@@          @@@        @@@@@
@@@@@@      @@@@           @@@@@           @@@@      @@@@@*
 @@@@@@@   @@@@@           @@@@@           @@@@@   @@@@@@@ 
 @@@@@@@@@  @@@@@        @@@@@@@@@        @@@@@  @@@@@@@@@ 
@@@@@@@@@@@   @@@@@@@@@@@@@@   @@@@@@@@@@@@@@   @@@@@@@@@@@
      @@@@@@@  @@@@@@@@@@@@     @@@@@@@@@@@@  @@@@@@@      
                 @@@@@@@@@@  @  @@@@@@@@@@                 
                     @@@@@@@@@@@@@@@@@                     
                      @@@@@@@@@@@@@@@                      
                 @@  @@  @@@@@@@@@  @@  @@                 
           @@@@@@@@@    @@ @@ @@ @@    @@@@@@@@@           
      @@@@@@@@@@@@@@@@     @@ @@     @@@@@@@@@@@@@@@@      
        @@@@@@@@@@@                     @@@@@@@@@@@        
          @@@@@@                          *@@@@@@          
           @@@@                             @@@@           ")
        ' End stops the process here, so nothing after an Endgame call ever runs.
        Delay(1000)
        End

    End Function

    ''' <summary>
    ''' Draws the status header and the main menu. Money and People are the values passed at call
    ''' time, while morale, day and week are read straight from the module fields.
    ''' </summary>
    Public Function ConsoleTownBuildGui(Money As Decimal, TownName As String, Name As String, People As Integer)
        Console.Clear()
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine("Welcome " & Name & " to " & TownName & "!")
        Console.ForegroundColor = ConsoleColor.Yellow
        Console.WriteLine("Gold : " & Money)
        Console.ForegroundColor = ConsoleColor.Cyan
        Console.WriteLine("Villagers : " & (People))
        Console.WriteLine("Morale : " & int_Morale)
        Console.ForegroundColor = ConsoleColor.Green
        Console.WriteLine("Day : " & int_Day)
        Console.WriteLine("Week : " & int_Week)
        Console.ForegroundColor = ConsoleColor.White
        Console.WriteLine("")
        Console.WriteLine("1. Buy")
        Console.WriteLine("2. Sell")
        Console.WriteLine("3. Town Stats")
        Console.WriteLine("4. Assign Roles")
        Console.WriteLine("5. Research")
        Console.WriteLine("6. End Turn")
        Console.WriteLine("")
        ' Uses the same rule as the turn-end housing check, farmers * 2 + 7 against every slot
        ' except the homeless, so the warning shows exactly when villagers would be made homeless
        ' at the end of this turn.
        If ary_RoleList(0) + ary_RoleList(1) + ary_RoleList(2) + ary_RoleList(3) + ary_RoleList(5) + ary_RoleList(6) > (ary_RoleList(3) * 2) + 7 Then
            Console.ForegroundColor = ConsoleColor.DarkRed
            Console.WriteLine("WARNING IF YOU DO NOT ASSIGN MORE FARMERS, VILLAGERS WILL BECOME HOMELESS")
            Console.ForegroundColor = ConsoleColor.White
        End If
        Console.WriteLine("")

    End Function
    ''' <summary>
    ''' Blocks until the player types a number above 0.5 and below Max + 0.5, rounds it into
    ''' dec_selection and returns nothing. For example, with Max 6, 2.4 becomes 2, 6.4 becomes 6,
    ''' and 0.5 is refused.
    ''' </summary>
    Public Function TakeInput(Max As Integer)
        int_EnteredAmount = 0
        str_SelectionGood = "Bad"
        While str_SelectionGood <> "Good"
            str_Selection = "0"
            str_Selection = Console.ReadLine

            If IsNumeric(str_Selection) Then

                dec_selection = CDec(str_Selection)
                ' Because both bounds are excluded, rounding can only give 1 to Max.
                If dec_selection < (Max + 0.5) And dec_selection > 0.5 Then
                    dec_selection = Math.Round(dec_selection)
                    str_SelectionGood = "Good"

                Else
                    ' The first six bad numbers get the range hint; after that the message turns
                    ' curt.
                    If int_EnteredAmount > 5 Then
                        Console.WriteLine("You can't do that m'lord...")
                    Else
                        Console.WriteLine("Please make sure your number is between 1 and " & Max & " m'lord...")
                    End If


                End If
            Else
                ' Non-numeric input is refused silently until more than five attempts, and then
                ' shows a red warning.
                If int_EnteredAmount > 5 Then
                    Console.ForegroundColor = ConsoleColor.Red
                    Console.WriteLine("You can't do that m'lord. Press Enter to Retry")
                    Console.ForegroundColor = ConsoleColor.White
                End If

            End If
            int_EnteredAmount += 1
        End While
        str_SelectionGood = "Bad"
        str_Selection = "0"
    End Function
    ''' <summary>
    ''' Busy-waits by counting instead of sleeping; the i += 1 inside the loop plus Next make the
    ''' count step by 2, so the loop runs about 500,000 * ms times and its length depends on the
    ''' CPU.
    ''' </summary>
    Public Function Delay(ByVal ms As Long)
        Dim i As Long = 1
        For i = 1 To 1000000 * ms
            i += 1
        Next i
    End Function

    ''' <summary>
    ''' Moves villagers between unassigned and role slot arraynumber when dec_selection equals
    ''' decselect. Positive amounts need enough unassigned villagers and must fit within Building *
    ''' BuildingMax. Negative amounts unassign unless unasignable is 1. 0 changes nothing, and
    ''' non-numeric input is ignored.
    ''' </summary>
    Public Function AssignRoles(decselect As Integer, arraynumber As Integer, Building As Integer, BuildingMax As Integer, unasignable As Integer)

        ' The Long loop bound is 1000000 * ms, so large ms values scale the wait linearly.
        If dec_selection = decselect Then
            ' Cleared before reading so that a non-numeric answer leaves dec_selection at 0, not
            ' at the menu number.
            dec_selection = 0
            Console.WriteLine("How many? (Type negative to unassign)")
            str_Selection = Console.ReadLine
            If IsNumeric(str_Selection) Then
                dec_selection = CDec(str_Selection)

                ' Rounds to the nearest whole number, with halves going to the even number, so 2.5
                ' becomes 2 and 3.5 becomes 4.
                dec_selection = Math.Round(dec_selection)
                'If the amount you want to assign is positive
                If dec_selection >= 0 And dec_selection <= ary_RoleList(0) And ((dec_selection + ary_RoleList(arraynumber)) <= (Building * BuildingMax)) Then
                    ary_RoleList(0) -= dec_selection
                    ary_RoleList(arraynumber) += dec_selection

                End If
                'If you want to unnasign
                If dec_selection <= 0 And Math.Abs(dec_selection) <= ary_RoleList(arraynumber) And unasignable = 0 Then
                    ary_RoleList(arraynumber) -= Math.Abs(dec_selection)
                    ary_RoleList(0) += Math.Abs(dec_selection)
                End If

            End If

            ' Leaving 0 here is what makes the other AssignRoles calls in the same menu pass skip,
            ' and it keeps the menu loop running.
            dec_selection = 0

        End If
    End Function

    ''' <summary>
    ''' Gives its result through int_FunctionResult, not through its return value: the new count
    ''' after a sale, or Building unchanged when this menu item was not chosen or the input was
    ''' refused.
    ''' </summary>
    Public Function SellBuildings(decselect As Integer, ExcludeArray As Integer, arraynumber As Integer, Building As Integer, BuildingMax As Integer, MoneyAmount As Integer) As Integer
        If dec_selection = decselect Then
            Console.WriteLine("How many do you wish to sell m'lord?")
            str_Selection = Console.ReadLine
            If IsNumeric(str_Selection) Then
                ' The quantity must be above zero and no more than the number owned; anything else
                ' leaves the count as it is, without a message.
                If CDbl(str_Selection) > 0 And CDbl(str_Selection) <= Building Then
                    ' The typed string is converted to an Integer here; the refund is the quantity
                    ' times MoneyAmount.
                    int_EnteredAmount = str_Selection
                    int_money = int_money + (int_EnteredAmount * MoneyAmount)
                    int_FunctionResult = Building - int_EnteredAmount
                    If ExcludeArray = 1 Then
                        'Does nothing
                    Else
                        ' If fewer buildings remain than the workers they can hold, the extra
                        ' workers go back to unassigned so the slot fits the new limit exactly.
                        If ary_RoleList(arraynumber) > int_FunctionResult * BuildingMax Then

                            ary_RoleList(0) += ary_RoleList(arraynumber) - (BuildingMax * int_FunctionResult)
                            ary_RoleList(arraynumber) -= ary_RoleList(arraynumber) - (BuildingMax * int_FunctionResult)
                        End If
                    End If

                Else
                    int_FunctionResult = Building
                End If
            Else
                int_FunctionResult = Building
                Console.WriteLine("Please Enter Numbers only m'lord....")
                Console.Read()
            End If
        Else
            int_FunctionResult = Building
        End If
    End Function

    ''' <summary>
    ''' Gives its result through int_FunctionResult like SellBuildings: the count plus the quantity
    ''' bought, or Building unchanged when not chosen, when the quantity is not positive, or when
    ''' the gold is short.
    ''' </summary>
    Public Function BuyBuildings(decselect As Integer, Building As Integer, MoneyAmount As Integer)
        If dec_selection = decselect Then
            Console.WriteLine("How many do you wish to buy m'lord?")
            str_Selection = Console.ReadLine
            If IsNumeric(str_Selection) Then
                ' The typed string is converted to an Integer before the checks below use it.
                int_EnteredAmount = str_Selection
                'Makes sure that the money is high enough to buy whatever they want to buy
                If CDbl(str_Selection) > 0 And int_money >= (MoneyAmount * int_EnteredAmount) Then
                    int_money = int_money - (int_EnteredAmount * MoneyAmount)
                    int_FunctionResult = Building + int_EnteredAmount
                Else
                    int_FunctionResult = Building
                End If
            Else
                int_FunctionResult = Building
                Console.WriteLine("Please Enter Numbers only m'lord...")
                Console.Read()
            End If
        Else
            int_FunctionResult = Building
        End If
    End Function

    ''' <summary>
    ''' Prints one line of the research menu from the flag at arraynumber: the offer text while the
    ''' flag is 0, or unlockedtext followed by " UNLOCKED*" once it is 1.
    ''' </summary>
    Public Function CreateResearchLabel(arraynumber As Integer, text As String, unlockedtext As String)
        If ary_Unlockables(arraynumber) = 0 Then
            Console.WriteLine(text)
        Else
            If ary_Unlockables(arraynumber) = 1 Then
                Console.WriteLine(unlockedtext + " UNLOCKED*")
            Else
                Console.WriteLine("*LOCKED*")

            End If
        End If
    End Function
End Module
