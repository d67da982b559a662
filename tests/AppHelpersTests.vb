Imports System.Net
Imports System.Threading
Imports Localization

' Each call passes keys whose XOR equals the member's own constant, as the module's summary says.
Public Class AppHelpersTests

    <Fact>
    Public Sub SettingsIsOneSharedInstance()
        ' Both reads must return one and the same object, not merely equal ones.
        Assert.Same(AppHelpers.Settings, AppHelpers.Settings)
    End Sub

    <Fact>
    Public Sub SyncLockGuardRejectsValueTypesAndEnterMonitorTakesTheLock()
        ' The value 5 is boxed before the check, and the guard rejects it; a reference object and
        ' Nothing both pass without throwing.
        Assert.Throws(Of ArgumentException)(Sub() CheckSyncLockTarget(5, "I"c, 0))
        CheckSyncLockTarget(New Object(), "I"c, 0)
        CheckSyncLockTarget(Of Object)(Nothing, "I"c, 0)

        Dim target As New Object()
        Dim lockTaken As Boolean
        ' The helper reports through lockTaken whether the monitor was entered.
        EnterMonitor(target, lockTaken, "a"c, "F"c)
        Assert.True(lockTaken)
        ' The lock must be released on this thread, or the target would stay locked for the rest
        ' of the test run.
        Monitor.Exit(target)
    End Sub

    <Fact>
    Public Sub IsSameReferenceComparesReferences()
        Dim one As New Version(1, 0)
        Assert.True(IsSameReference(one, one, 1, 0))
        ' The two Version objects are equal by value, so False shows that the helper compares
        ' references, not Equals.
        Assert.False(IsSameReference(one, New Version(1, 0), 1, 0))
    End Sub

    <Fact>
    Public Sub ControlSettersChangeTheControl()
        Using box As New TextBox()
            box.Multiline = True
            ' Multiline is set first, so the scroll-bar setting has a visible effect on a
            ' multi-line box.
            SetControlLocation(box, New Point(7, 9), 27, ChrW(0))
            SetScrollBars(box, ScrollBars.Both, 23, 0)
            SetReadOnly(box, True, 0, "5"c)
            Assert.Equal(New Point(7, 9), box.Location)
            Assert.Equal(ScrollBars.Both, box.ScrollBars)
            Assert.True(box.ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub ControlReadersGiveSelectedItemAndProgress()
        Using combo As New ComboBox(), bar As New ProgressBar()
            combo.Items.AddRange(New Object() {"one", "two"})
            combo.SelectedIndex = 1
            Assert.Equal("two", GetSelectedItem(combo, 20, ChrW(0)))

            bar.Maximum = 40
            bar.Value = 12
            ' One method reads two properties: the second key picks Maximum ("{"c, 40) or Value
            ' ("|"c, 12).
            Assert.Equal(40, GetProgressValue(bar, 0, "{"c))
            Assert.Equal(12, GetProgressValue(bar, 0, "|"c))
        End Using
    End Sub

    <Fact>
    Public Sub WebProxyIsTheDefaultAndSetOnTheClient()
        Dim proxy As IWebProxy = GetDefaultProxy(39, 0)
        Assert.Same(WebRequest.DefaultWebProxy, proxy)
        Using client As New WebClient()
            ' Creating the proxy opens no connection; it is only an object to assign and compare
            ' by reference.
            Dim other As New WebProxy("http://localhost:8080/")
            SetClientProxy(client, other, "n"c, ChrW(0))
            Assert.Same(other, client.Proxy)
        End Using
    End Sub

    <Fact>
    Public Sub TextIsJoinedReplacedAndConverted()
        Assert.Equal("abc", JoinStrings(New String() {"a", "b", "c"}, 11, 0))
        ' Start 2 drops the first character, leaving "AaA"; count 2 with text comparison replaces
        ' "A" and "a", giving "xxA".
        Assert.Equal("xxA", ReplaceText("aAaA", "a", "x", 2, 2, CompareMethod.Text, 0, "H"c))
        Assert.Equal("42", ConvertToString(42, 32, 0))
    End Sub

    <Fact>
    Public Sub GetResourceFillsTheRunTimeMessage()
        ' "size" fills the single placeholder of the run-time message text.
        Assert.Equal("Argument 'size' is not a valid value.", GetResource("Argument_InvalidValue1", New String() {"size"}, 70, 0))
    End Sub

    <Fact>
    Public Sub GetInnerExceptionGivesTheWrappedOneOrNothing()
        Dim inner As New InvalidOperationException()
        Assert.Same(inner, GetInnerException(New Exception("outer", inner), 3, 0))
        ' An exception built without an inner exception gives Nothing rather than throwing.
        Assert.Null(GetInnerException(New Exception("alone"), 3, 0))
    End Sub

    <Fact>
    Public Sub GetCurrentAssemblyIsTheLibrary()
        Assert.Same(GetType(AppHelpers).Assembly, GetCurrentAssembly(94, 0))
    End Sub

    <Fact>
    Public Sub ResourceManagerIsCreatedOnceForThisAssembly()
        Assert.Same(ResourceStrings.ResourceManager, ResourceStrings.ResourceManager)
        ' MainAssembly is a non-public field of ResourceManager, read by reflection, so this check
        ' depends on that framework detail.
        Dim mainAssembly = GetType(Resources.ResourceManager).GetField("MainAssembly", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Same(GetType(AppHelpers).Assembly, mainAssembly.GetValue(ResourceStrings.ResourceManager))
    End Sub

    <Fact>
    Public Sub MismatchedKeysChangeNothingAndGiveNothing()
        Using box As New TextBox(), combo As New ComboBox(), bar As New ProgressBar(), client As New WebClient()
            ' Each of these calls has one key changed, so the control must keep its defaults:
            ' empty location, no scroll bars, and not read-only.
            SetControlLocation(box, New Point(7, 9), 27, "A"c)
            SetScrollBars(box, ScrollBars.Both, 23, 1)
            SetReadOnly(box, True, 1, "5"c)
            Assert.Equal(Point.Empty, box.Location)
            Assert.Equal(ScrollBars.None, box.ScrollBars)
            Assert.False(box.ReadOnly)

            Dim before As IWebProxy = client.Proxy
            SetClientProxy(client, New WebProxy(), "n"c, "n"c)
            Assert.Same(before, client.Proxy)

            Dim lockTaken As Boolean
            ' With mismatched keys, the monitor is never entered, so there is nothing to release
            ' afterwards.
            EnterMonitor(box, lockTaken, "a"c, "a"c)
            Assert.False(lockTaken)
            ' The boxed value 5 does not throw here, because the guard does nothing when its keys
            ' mismatch.
            CheckSyncLockTarget(5, "I"c, 1)

            combo.Items.Add("one")
            combo.SelectedIndex = 0
            ' The getters give Nothing on mismatched keys, even when a real value exists, such as
            ' the selected "one".
            Assert.Null(GetSelectedItem(combo, 21, ChrW(0)))
            Assert.Null(GetDefaultProxy(39, 1))
            Assert.Null(JoinStrings(New String() {"a"}, 11, 1))
            Assert.Null(ReplaceText("a", "a", "b", 1, -1, CompareMethod.Binary, 1, "H"c))
            Assert.Null(ConvertToString(42, 32, 1))
            Assert.Null(GetResource("Argument_InvalidValue1", New String() {"size"}, 70, 1))
            Assert.Null(GetInnerException(New Exception("outer", New Exception()), 3, 1))
            Assert.Null(GetCurrentAssembly(94, 1))

            ' With mismatched keys, the result is True even for two distinct objects, not the
            ' reference comparison.
            Assert.True(IsSameReference(New Object(), New Object(), 1, 1))
            ' A third key gives 15 on a fresh bar, which is neither its default Maximum (100) nor
            ' its Value (0).
            Assert.Equal(15, GetProgressValue(bar, 0, "}"c))
        End Using
    End Sub

End Class
