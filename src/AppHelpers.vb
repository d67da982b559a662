' Wraps single framework calls, such as settings access, monitor entry, control and text box
' setters, web proxy handling, string replacement and resource lookup. Each call runs only when
' the XOR of its two key arguments equals a fixed number. When that guard fails, setters do
' nothing and most getters return Nothing. The methods share no state, so callers must pass a
' matching key pair for the wrapped action to take place.
Imports System.Net
Imports Microsoft.VisualBasic.CompilerServices

<HideModuleName()>
Friend Module AppHelpers

    <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")>
    Friend ReadOnly Property Settings() As My.MySettings
        Get
            ' Returns the shared default settings instance, so every caller reads and writes the
            ' same object.
            Return My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' Throws only when the keys match and the target is a value type. A Nothing or reference-type
    ''' target passes. Example: keyA ChrW(1) and keyB 72 give 1 Xor 72 = 73, so the check runs.
    ''' </summary>
    Friend Sub CheckSyncLockTarget(Of T)(ByVal target As T, ByVal keyA As Char, ByVal keyB As Short)
        If (keyB Xor AscW(keyA)) - 73 = 0 Then
            If target IsNot Nothing AndAlso target.GetType().IsValueType Then
                Throw New ArgumentException("'SyncLock' operand must be of a reference type.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Monitor.Enter sets lockTaken through ByRef. When the keys do not XOR to 39, no lock is
    ''' entered and lockTaken keeps the value the caller passed.
    ''' </summary>
    Friend Sub EnterMonitor(Of T)(ByVal target As T, ByRef lockTaken As Boolean, ByVal keyA As Char, ByVal keyB As Char)
        If (AscW(keyB) Xor AscW(keyA)) - 39 = 0 Then
            Threading.Monitor.Enter(target, lockTaken)
        End If
    End Sub

    Friend Function IsSameReference(Of TSecond, TFirst)(ByVal first As TFirst, ByVal second As TSecond, ByVal keyA As Integer, ByVal keyB As Short) As Boolean
        If (keyA Xor keyB) - 1 = 0 Then
            Return Object.ReferenceEquals(first, second)
        End If
        ' On a key mismatch the method reports True, so the caller treats the two values as the
        ' same reference.
        Return True
    End Function

    Friend Sub SetControlLocation(Of TControl As Control)(ByVal control As TControl, ByVal location As Point, ByVal keyA As Short, ByVal keyB As Char)
        If (AscW(keyB) Xor keyA) - 27 = 0 Then
            control.Location = location
        End If
    End Sub

    Friend Sub SetScrollBars(Of TTextBox As TextBox)(ByVal textBox As TTextBox, ByVal scrollBars As ScrollBars, ByVal keyA As Integer, ByVal keyB As Short)
        If (keyA Xor keyB) - 23 = 0 Then
            textBox.ScrollBars = scrollBars
        End If
    End Sub

    Friend Sub SetReadOnly(Of TTextBox As TextBoxBase)(ByVal textBox As TTextBox, ByVal isReadOnly As Boolean, ByVal keyA As Integer, ByVal keyB As Char)
        If (AscW(keyB) Xor keyA) - 53 = 0 Then
            textBox.ReadOnly = isReadOnly
        End If
    End Sub

    Friend Function GetDefaultProxy(ByVal keyA As Short, ByVal keyB As Short) As IWebProxy
        If (keyB Xor keyA) - 39 = 0 Then
            Return WebRequest.DefaultWebProxy
        End If
        Return Nothing
    End Function

    Friend Sub SetClientProxy(Of TProxy As IWebProxy, TClient As WebClient)(ByVal client As TClient, ByVal proxy As TProxy, ByVal keyA As Char, ByVal keyB As Char)
        ' The proxy is assigned only when the character codes XOR to 110. Otherwise the client
        ' keeps its current proxy.
        If (AscW(keyA) Xor AscW(keyB)) - 110 = 0 Then
            client.Proxy = proxy
        End If
    End Sub

    Friend Function GetSelectedItem(Of TComboBox As ComboBox)(ByVal comboBox As TComboBox, ByVal keyA As Integer, ByVal keyB As Char) As Object
        If (AscW(keyB) Xor keyA) - 20 = 0 Then
            Return comboBox.SelectedItem
        End If
        Return Nothing
    End Function

    Friend Function JoinStrings(ByVal parts() As String, ByVal keyA As Integer, ByVal keyB As Short) As String
        If (keyB Xor keyA) - 11 = 0 Then
            ' String.Concat treats Nothing elements as empty strings.
            Return String.Concat(parts)
        End If
        Return Nothing
    End Function

    Friend Function ReplaceText(Of TFind As Class, TReplacement As Class, TExpression As Class)(ByVal expression As TExpression, ByVal find As TFind, ByVal replacement As TReplacement, ByVal start As Integer, ByVal count As Integer, ByVal compare As CompareMethod, ByVal keyA As Short, ByVal keyB As Char) As String
        If (AscW(keyB) Xor keyA) - 72 = 0 Then
            ' Casting through Object requires each generic argument to be a String or Nothing. Any
            ' other reference type raises InvalidCastException.
            Return Replace(DirectCast(CObj(expression), String), DirectCast(CObj(find), String), DirectCast(CObj(replacement), String), start, count, compare)
        End If
        Return Nothing
    End Function

    Friend Function GetProgressValue(Of TProgressBar As ProgressBar)(ByVal progressBar As TProgressBar, ByVal keyA As Short, ByVal keyB As Char) As Integer
        ' The offset from 123 picks the result: 0 returns Maximum, 1 returns Value, and any other
        ' offset returns 15. Example: keyA 120 with keyB ChrW(3) gives 123, which returns Maximum.
        Select Case (keyA Xor AscW(keyB)) - 123
            Case 0
                Return progressBar.Maximum
            Case 1
                Return progressBar.Value
            Case Else
                Return 15
        End Select
    End Function

    Friend Function ConvertToString(Of T)(ByVal value As T, ByVal keyA As Integer, ByVal keyB As Short) As String
        If (keyB Xor keyA) - 32 = 0 Then
            Return CStr(CObj(value))
        End If
        Return Nothing
    End Function

    Friend Function GetResource(Of TKey As Class)(ByVal resourceKey As TKey, ByVal args() As String, ByVal keyA As Short, ByVal keyB As Short) As String
        If (keyB Xor keyA) - 70 = 0 Then
            ' resourceKey must be a String or Nothing. The args fill the format placeholders of
            ' the looked-up resource.
            Return Utils.GetResourceString(DirectCast(CObj(resourceKey), String), args)
        End If
        Return Nothing
    End Function

    Friend Function GetInnerException(Of TException As Exception)(ByVal ex As TException, ByVal keyA As Integer, ByVal keyB As Short) As Exception
        If (keyB Xor keyA) - 3 = 0 Then
            ' Returns only the directly wrapped exception, not the innermost one in a chain.
            Return ex.InnerException
        End If
        Return Nothing
    End Function

    Friend Function GetCurrentAssembly(ByVal keyA As Integer, ByVal keyB As Short) As Reflection.Assembly
        If (keyB Xor keyA) - 94 = 0 Then
            ' The executing assembly is the one that contains this module.
            Return Reflection.Assembly.GetExecutingAssembly()
        End If
        Return Nothing
    End Function

End Module
