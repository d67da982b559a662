Imports System.Net
Imports Localization

' Calls each AppHelpers member with keys whose XOR equals that member's constant.
Module Program

    ''' <summary>
    ''' Each step prints one result, so the console output covers every helper in turn; the helpers
    ''' are imported from Localization and called without qualification.
    ''' </summary>
    Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.WriteLine("No words given; try: Example.exe WORDS...")
            ' With no arguments, args becomes "hello", " ", "world", so later steps still have a
            ' first word and a non-empty list to join.
            args = New String() {"hello", " ", "world"}
        End If
        Console.WriteLine("Settings: " & AppHelpers.Settings.GetType().FullName)

        Using box As New TextBox(), combo As New ComboBox(), bar As New ProgressBar()
            box.Multiline = True
            SetReadOnly(box, True, 0, "5"c)
            SetScrollBars(box, ScrollBars.Vertical, 23, 0)
            SetControlLocation(box, New Point(10, 20), 27, ChrW(0))
            Console.WriteLine("TextBox: read-only {0}, scroll bars {1}, at {2}", box.ReadOnly, box.ScrollBars, box.Location)

            combo.Items.AddRange(args)
            ' Selecting the last word means GetSelectedItem should print that word, for example
            ' "world" in the default case.
            combo.SelectedIndex = args.Length - 1
            Console.WriteLine("ComboBox selected: " & CStr(GetSelectedItem(combo, 20, ChrW(0))))

            bar.Maximum = 50
            bar.Value = 30
            ' The same helper is called twice with different second keys: "{"c returns Maximum
            ' (50) and "|"c returns Value (30).
            Console.WriteLine("ProgressBar: maximum {0}, value {1}", GetProgressValue(bar, 0, "{"c), GetProgressValue(bar, 0, "|"c))
        End Using

        Dim joined As String = JoinStrings(args, 11, 0)
        Console.WriteLine("Joined: " & joined)
        ' Start 1 and count -1 replace every match, and CompareMethod.Text ignores case; with the
        ' default words, "hello world" becomes "* world".
        Console.WriteLine("Replaced: " & ReplaceText(joined, args(0), "*", 1, -1, CompareMethod.Text, 0, "H"c))
        Console.WriteLine("Converted: " & ConvertToString(args.Length, 32, 0))
        ' The word fills the message's placeholder, so "hello" gives "Argument 'hello' is not a
        ' valid value.".
        Console.WriteLine("Resource: " & GetResource("Argument_InvalidValue1", New String() {args(0)}, 70, 0))
        ' This prints "TimeoutException", the type of the wrapped exception.
        Console.WriteLine("Inner exception: " & GetInnerException(New Exception("outer", New TimeoutException()), 3, 0).GetType().Name)
        Console.WriteLine("Assembly: " & GetCurrentAssembly(94, 0).GetName().Name)

        Using client As New WebClient()
            SetClientProxy(client, GetDefaultProxy(39, 0), "n"c, ChrW(0))
            Console.WriteLine("WebClient proxy is the default: " & IsSameReference(client.Proxy, WebRequest.DefaultWebProxy, 1, 0))
        End Using
    End Sub

End Module
