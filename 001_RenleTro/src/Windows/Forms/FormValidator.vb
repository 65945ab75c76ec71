' Attaches validation rules to Windows Forms controls, tracks whether each control currently holds
' acceptable text, and tints invalid controls with a warning back color. Each Add method builds a
' rule object and stores it both in the registration list and in the control's Tag. It then sets
' the starting text, hooks KeyPress, TextChanged, Leave and (for combo boxes)
' SelectedIndexChanged, and validates once. From then on every text change re-runs the rule
' through the Tag lookup, updates the rule's IsValid flag and back color, and raises
' ControlValidated; on Leave the text may be trimmed and, when valid, reformatted. The form reads
' the results through AllControlsAreValid, GetFirstInvalidControl, IsControlValid and
' SetFocusToFirstInvalidControl, which read the stored flags rather than re-running any rule.
Imports System.Drawing
Imports System.Net

Namespace Windows.Forms
    Public Class FormValidator
        ''' <summary>
        ''' Rules in registration order; this order, not tab order, decides which control counts as
        ''' the first invalid one.
        ''' </summary>
        Private mControls As New List(Of ValidationControlInfo)

        ''' <summary>
        ''' Shared by every validator instance; Validate paints an invalid control with it unless it
        ''' equals Color.Empty, in which case invalid controls keep their original color.
        ''' </summary>
        Public Shared ReadOnly InvalidBackColor As System.Drawing.Color = Color.LightPink

        ''' <summary>
        ''' Raised only by SetFocusToFirstInvalidControl, and before Select moves the focus.
        ''' </summary>
        Public Event MovingFocusToControl As MovingFocusToControlDelegate '<-- Help the owning form keep track of which control we THINK we'll give focus to
        ''' <summary>
        ''' Raised after every validation of any registered control, including the first one inside
        ''' Add, so a handler must be attached before the Add calls to see the initial states.
        ''' </summary>
        Public Event ControlValidated As ControlValidatedDelegate

        ''' <summary>
        ''' The rule turns AutoTrim on, so the text is trimmed when focus leaves; for a ComboBox
        ''' only a selected item counts, not typed text.
        ''' </summary>
        Public Sub AddNotBlank(ByVal Ctrl As Control, ByVal InitValue As String)
            Add(New NotBlankValidationControlInfo(Me, Ctrl), InitValue)
        End Sub

        ''' <summary>
        ''' The Integer overload converts InitValue with ToString in the current culture; the String
        ''' overload lets the caller start with text that may be blank or out of range, which then
        ''' shows as invalid at once.
        ''' </summary>
        Public Sub AddInteger(ByVal Ctrl As Control, ByVal InitValue As Integer, ByVal MinValue As Integer, ByVal MaxValue As Integer, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New IntegerValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue.ToString)
        End Sub
        Public Sub AddInteger(ByVal Ctrl As Control, ByVal InitValue As String, ByVal MinValue As Integer, ByVal MaxValue As Integer, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New IntegerValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue)
        End Sub

        ''' <summary>
        ''' Besides the range check, this rule blocks non-digit keystrokes and sizes a TextBox to
        ''' the longer of the two bounds' texts.
        ''' </summary>
        Public Sub AddUInteger(ByVal Ctrl As Control, ByVal InitValue As UInteger, ByVal MinValue As UInteger, ByVal MaxValue As UInteger, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New UIntegerValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue.ToString)
        End Sub
        Public Sub AddUInteger(ByVal Ctrl As Control, ByVal InitValue As String, ByVal MinValue As UInteger, ByVal MaxValue As UInteger, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New UIntegerValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue)
        End Sub

        ''' <summary>
        ''' Same shape as the unsigned rule, but a leading minus sign is accepted.
        ''' </summary>
        Public Sub AddLong(ByVal Ctrl As Control, ByVal InitValue As Long, ByVal MinValue As Long, ByVal MaxValue As Long, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New LongValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue.ToString)
        End Sub
        Public Sub AddLong(ByVal Ctrl As Control, ByVal InitValue As String, ByVal MinValue As Long, ByVal MaxValue As Long, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New LongValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue)
        End Sub

        Public Sub AddULong(ByVal Ctrl As Control, ByVal InitValue As ULong, ByVal MinValue As ULong, ByVal MaxValue As ULong, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New ULongValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue.ToString)
        End Sub
        Public Sub AddULong(ByVal Ctrl As Control, ByVal InitValue As String, ByVal MinValue As ULong, ByVal MaxValue As ULong, _
                              Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New ULongValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AlwaysAllowZero, AllowBlank), InitValue)
        End Sub

        ''' <summary>
        ''' MaxLength defaults to 21 characters and is applied only when Ctrl is a TextBox; the
        ''' integer rules derive their length from the type or the bounds instead.
        ''' </summary>
        Public Sub AddDouble(ByVal Ctrl As Control, ByVal InitValue As Double, ByVal MinValue As Double, ByVal MaxValue As Double, _
                             Optional ByVal MaxLength As Integer = 21, _
                             Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New DoubleValidationControlInfo(Me, Ctrl, MinValue, MaxValue, MaxLength, AlwaysAllowZero, AllowBlank), InitValue.ToString)
        End Sub
        Public Sub AddDouble(ByVal Ctrl As Control, ByVal InitValue As String, ByVal MinValue As Double, ByVal MaxValue As Double, _
                             Optional ByVal MaxLength As Integer = 21, _
                             Optional ByVal AlwaysAllowZero As Boolean = False, Optional ByVal AllowBlank As Boolean = False)
            Add(New DoubleValidationControlInfo(Me, Ctrl, MinValue, MaxValue, MaxLength, AlwaysAllowZero, AllowBlank), InitValue)
        End Sub

        ''' <summary>
        ''' Blank text is always invalid for this rule, and AutoTrim is on.
        ''' </summary>
        Public Sub AddIPAddress(ByVal Ctrl As Control, ByVal InitIPAdrs As String)
            Add(New IPAddressValidationControlInfo(Me, Ctrl), InitIPAdrs)
        End Sub

        ''' <summary>
        ''' Bounds are inclusive and compared as full DateTime values, time of day included.
        ''' </summary>
        Public Sub AddDate(ByVal Ctrl As Control, ByVal InitValue As DateTime, ByVal MinValue As DateTime, ByVal MaxValue As DateTime, _
                           Optional ByVal AllowBlank As Boolean = False)
            Add(New DateValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AllowBlank), InitValue.ToString)
        End Sub
        Public Sub AddDate(ByVal Ctrl As Control, ByVal InitValue As String, ByVal MinValue As DateTime, ByVal MaxValue As DateTime, _
                           Optional ByVal AllowBlank As Boolean = False)
            Add(New DateValidationControlInfo(Me, Ctrl, MinValue, MaxValue, AllowBlank), InitValue)
        End Sub

        ''' <summary>
        ''' Regex.IsMatch searches anywhere in the text, so Pattern must carry its own anchors to
        ''' constrain the whole value; for example \d+ accepts "a1".
        ''' </summary>
        Public Sub AddCustomRegEx(ByVal Ctrl As Control, ByVal InitText As String, ByVal Pattern As String, Optional ByVal AutoTrim As Boolean = False)
            Dim iCustomValCtrlInfo As New CustomRegExValidationControlInfo(Me, Ctrl, Pattern)

            iCustomValCtrlInfo.AutoTrim = AutoTrim

            Add(iCustomValCtrlInfo, InitText)
        End Sub

        ''' <summary>
        ''' This overload registers no reformatter, so on Leave the text is only trimmed, and only
        ''' when AutoTrim is set.
        ''' </summary>
        Public Sub AddCustom(ByVal Ctrl As Control, ByVal InitText As String, ByVal Validator As CustomValidator, Optional ByVal AutoTrim As Boolean = False)
            Dim iCustomValCtrlInfo As New CustomValidationControlInfo(Me, Ctrl, Validator, Nothing)

            iCustomValCtrlInfo.AutoTrim = AutoTrim

            Add(iCustomValCtrlInfo, InitText)
        End Sub

        ''' <summary>
        ''' This overload leaves AutoTrim off; a Nothing Validator makes the control always valid
        ''' and a Nothing Reformatter makes Reformat do nothing.
        ''' </summary>
        Public Sub AddCustom(ByVal Ctrl As Control, ByVal InitText As String, ByVal Validator As CustomValidator, ByVal Reformatter As CustomReformatter)
            Add(New CustomValidationControlInfo(Me, Ctrl, Validator, Reformatter), InitText)
        End Sub

        ''' <summary>
        ''' Reads the cached IsValid flags, so the answer reflects the last validation of each
        ''' control rather than re-running any rule.
        ''' </summary>
        Public Function AllControlsAreValid() As Boolean
            Return GetFirstInvalidControl() Is Nothing
        End Function

        Public Sub SetFocusToFirstInvalidControl()
            Dim iFirstInvalidControl As Control = GetFirstInvalidControl()

            If Not iFirstInvalidControl Is Nothing Then
                ' Raised before Select so the listener learns the target before the focus change
                ' fires Leave on the current control, which can itself trim, revalidate and
                ' reformat that control.
                RaiseEvent MovingFocusToControl(iFirstInvalidControl)
                iFirstInvalidControl.Select()
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing when the list is empty or every rule is valid.
        ''' </summary>
        Public Function GetFirstInvalidControl() As Control
            For Each iVCI As ValidationControlInfo In mControls
                If Not iVCI.IsValid Then
                    Return iVCI.Ctrl
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' A control that was never registered yields False, the same answer as an invalid one.
        ''' </summary>
        Public Function IsControlValid(ByVal Ctrl As Control) As Boolean
            Dim iResult As Boolean = False

            For Each iVCI As ValidationControlInfo In mControls
                If Ctrl Is iVCI.Ctrl Then
                    iResult = iVCI.IsValid
                    Exit For
                End If
            Next

            Return iResult
        End Function

        ''' <summary>
        ''' Called from ValidationControlInfo.Validate; the nested class can reach this private
        ''' member of its owner.
        ''' </summary>
        Private Sub OnControlValidated(ByVal vci As ValidationControlInfo)
            RaiseEvent ControlValidated(vci.Ctrl, vci.IsValid)
        End Sub

        Private Sub Add(ByVal vci As ValidationControlInfo, ByVal InitText As String)
            ' Tag is overwritten with the rule, and every handler below finds the rule only
            ' through Tag, so if the form later replaces Tag the control stops being revalidated
            ' while its last IsValid stays in mControls.
            vci.Ctrl.Tag = vci

            mControls.Add(vci)

            ' Text is set before TextChanged is hooked, so this assignment runs no validation; the
            ' explicit Validate at the end supplies the initial state.
            vci.Ctrl.Text = InitText

            ' Handlers are attached per call, so adding the same control twice hooks a second set
            ' that both route to the newer rule through Tag.
            AddHandler vci.Ctrl.KeyPress, AddressOf OnKeyPress
            AddHandler vci.Ctrl.TextChanged, AddressOf OnTextChanged

            ' The NotBlank rule judges a ComboBox by SelectedIndex, so a selection change has to
            ' trigger validation on its own.
            If TypeOf vci.Ctrl Is ComboBox Then
                AddHandler DirectCast(vci.Ctrl, ComboBox).SelectedIndexChanged, AddressOf OnSelectedIndexChanged
            End If

            AddHandler vci.Ctrl.Leave, AddressOf OnLeave

            ' Colors the control and raises ControlValidated for the starting text.
            vci.Validate()
        End Sub

        Private Sub OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim iCtrl As Control = TryCast(sender, Control)

            If Not iCtrl Is Nothing Then
                Dim iVCI As ValidationControlInfo = TryCast(iCtrl.Tag, ValidationControlInfo)

                If Not iVCI Is Nothing Then
                    iVCI.Validate()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Delegates to the rule's key filter; setting e.Handled there drops the typed character
        ''' before it reaches the control.
        ''' </summary>
        Private Sub OnKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim iCtrl As Control = TryCast(sender, Control)

            If Not iCtrl Is Nothing Then
                Dim iVCI As ValidationControlInfo = TryCast(iCtrl.Tag, ValidationControlInfo)

                If Not iVCI Is Nothing Then
                    iVCI.OnKeyPress(iCtrl, e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Every edit, programmatic Text assignments included, re-runs the rule, which keeps
        ''' IsValid in step with the current text.
        ''' </summary>
        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim iCtrl As Control = TryCast(sender, Control)

            If Not iCtrl Is Nothing Then
                Dim iVCI As ValidationControlInfo = TryCast(iCtrl.Tag, ValidationControlInfo)

                If Not iVCI Is Nothing Then
                    iVCI.Validate()
                End If
            End If
        End Sub

        Private Sub OnLeave(ByVal sender As Object, ByVal e As EventArgs)
            Dim iCtrl As Control = TryCast(sender, Control)

            If Not iCtrl Is Nothing Then
                Dim iVCI As ValidationControlInfo = TryCast(iCtrl.Tag, ValidationControlInfo)
                If iVCI Is Nothing Then Return

                If iVCI.AutoTrim Then
                    ' Assigning the trimmed text raises TextChanged when it differs, which
                    ' revalidates through OnTextChanged before IsValid is read below; for example
                    ' "  5 " becomes "5" and is judged afresh.
                    iCtrl.Text = iCtrl.Text.Trim
                End If

                If iVCI.IsValid Then
                    ' Reformatting runs only on valid text; of the rules here only the custom rule
                    ' overrides DoReformatting, so for the others this does nothing.
                    iVCI.Reformat()
                End If
            End If
        End Sub

        ' -----------------------------------------------------------------------------
        ' inner classes
        ' -----------------------------------------------------------------------------
        Private MustInherit Class ValidationControlInfo
            ''' <summary>
            ''' Back-reference used by Validate to raise the owner's ControlValidated event.
            ''' </summary>
            Public Owner As FormValidator
            Public Ctrl As Control

            ''' <summary>
            ''' Captured once in the constructor, before Add sets any text, and restored whenever
            ''' the control validates.
            ''' </summary>
            Public ValidBackColor As Color

            Public AutoTrim As Boolean
            ''' <summary>
            ''' False until the first Validate, which Add performs immediately.
            ''' </summary>
            Public IsValid As Boolean

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control)
                Me.Owner = Owner
                Me.Ctrl = Ctrl

                ValidBackColor = Ctrl.BackColor

                AutoTrim = False
                IsValid = False
            End Sub

            Public Sub Validate()
                ' Subclasses decide validity; this method owns the side effects shared by all
                ' rules, coloring the control and notifying the owner.
                IsValid = DoValidation(Ctrl)

                If IsValid Or InvalidBackColor = Color.Empty Then
                    Ctrl.BackColor = ValidBackColor
                Else
                    Ctrl.BackColor = InvalidBackColor
                End If

                Owner.OnControlValidated(Me)
            End Sub

            Public Sub Reformat()
                DoReformatting(Ctrl)
            End Sub

            ''' <summary>
            ''' No-op by default, so rules without a key filter accept every keystroke and rely on
            ''' DoValidation alone.
            ''' </summary>
            Public Overridable Sub OnKeyPress(ByVal Ctrl As Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)

            End Sub

            ''' <summary>
            ''' The base answer False makes a rule that overrides nothing always invalid.
            ''' </summary>
            Public Overridable Function DoValidation(ByVal Ctrl As Control) As Boolean
                Return False
            End Function

            ''' <summary>
            ''' The Boolean result is ignored by Reformat.
            ''' </summary>
            Public Overridable Function DoReformatting(ByVal Ctrl As Control) As Boolean
                Return False
            End Function
        End Class

        Private Class NotBlankValidationControlInfo
            Inherits ValidationControlInfo

            ''' <summary>
            ''' MaxLength defaults to -1, meaning the TextBox limit is left alone; AddNotBlank never
            ''' passes it.
            ''' </summary>
            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, Optional ByVal MaxLength As Integer = -1)
                MyBase.New(Owner, Ctrl)

                If MaxLength >= 0 Then
                    Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                    If Not iTB Is Nothing Then
                        iTB.MaxLength = MaxLength
                    End If
                End If

                AutoTrim = True
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As Control) As Boolean
                Dim iResult As Boolean = False

                If TypeOf Ctrl Is ComboBox Then
                    ' -1 means no item is selected, so typed text that matches no item is still
                    ' invalid.
                    iResult = DirectCast(Ctrl, ComboBox).SelectedIndex > -1
                Else
                    ' Trimming here means a whitespace-only entry counts as blank even before
                    ' Leave trims it.
                    iResult = Not String.IsNullOrEmpty(Ctrl.Text.Trim)
                End If

                Return iResult
            End Function
        End Class

        Private Class IntegerValidationControlInfo
            Inherits ValidationControlInfo

            Protected mMinValue As Integer
            Protected mMaxValue As Integer

            Protected mAlwaysAllowZero As Boolean
            Protected mAllowBlank As Boolean

            Public ReadOnly MaxIntegerLen As Integer

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal MinValue As Integer, ByVal MaxValue As Integer, ByVal AlwaysAllowZero As Boolean, ByVal AllowBlank As Boolean)
                MyBase.New(Owner, Ctrl)

                ' "-2147483648" is 11 characters and "2147483647" is 10, so the limit is 11
                ' whatever bounds are passed in.
                MaxIntegerLen = Math.Max(Integer.MaxValue.ToString.Length, Integer.MinValue.ToString.Length)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    iTB.MaxLength = MaxIntegerLen
                End If

                mMinValue = MinValue
                mMaxValue = MaxValue

                mAlwaysAllowZero = AlwaysAllowZero
                mAllowBlank = AllowBlank
            End Sub

            Public Overrides Sub OnKeyPress(ByVal Ctrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                ' Only the empty string takes this path; whitespace goes on to TryParse and fails
                ' there.
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    Return mAllowBlank
                End If

                Dim iTemp As Integer

                ' Integer.TryParse uses the current culture and permits surrounding whitespace and
                ' a sign, so " 42" parses; overflowing text such as "2147483648" fails.
                If Not Integer.TryParse(Ctrl.Text, iTemp) Then
                    Return False
                End If

                ' Zero passes outside the range only when AlwaysAllowZero is set; for example with
                ' bounds 10 to 20, "0" is valid only with that flag and "9" never is.
                If (mMinValue <= iTemp AndAlso iTemp <= mMaxValue) OrElse (mAlwaysAllowZero AndAlso iTemp = 0) Then
                    Return True
                Else
                    Return False
                End If
            End Function
        End Class

        Private Class UIntegerValidationControlInfo
            Inherits ValidationControlInfo

            Protected mMinValue As UInteger
            Protected mMaxValue As UInteger

            Protected mAlwaysAllowZero As Boolean
            Protected mAllowBlank As Boolean

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal MinValue As UInteger, ByVal MaxValue As UInteger, ByVal AlwaysAllowZero As Boolean, ByVal AllowBlank As Boolean)
                MyBase.New(Owner, Ctrl)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    Dim iMaxLen As Integer = 0, iTempMaxLen As Integer

                    ' MaxLength is the longer of the two bound texts; with bounds 1 and 65535 it
                    ' is 5, so values longer than the maximum's text cannot be typed.
                    iTempMaxLen = MinValue.ToString.Length
                    If iTempMaxLen > iMaxLen Then iMaxLen = iTempMaxLen

                    iTempMaxLen = MaxValue.ToString.Length
                    If iTempMaxLen > iMaxLen Then iMaxLen = iTempMaxLen

                    iTB.MaxLength = iMaxLen
                End If

                mMinValue = MinValue
                mMaxValue = MaxValue

                mAlwaysAllowZero = AlwaysAllowZero
                mAllowBlank = AllowBlank
            End Sub

            Public Overrides Sub OnKeyPress(ByVal Ctrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)
                ' Control characters stay allowed so Backspace and clipboard shortcuts work;
                ' pasted text is not filtered here, which is why DoValidation checks the
                ' characters again.
                e.Handled = Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar))
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    Return mAllowBlank
                End If

                Dim iStr As String = Ctrl.Text

                ' Char.IsDigit also admits non-ASCII decimal digits, and TryParse would accept a
                ' sign or whitespace; this pattern limits the text to ASCII digits.
                If Not System.Text.RegularExpressions.Regex.IsMatch(iStr, "^[0123456789]+$") Then
                    Return False
                End If

                Dim iI As UInteger

                ' TryParse still rejects values beyond UInteger.MaxValue, for example
                ' "4294967296".
                If Not UInteger.TryParse(iStr, iI) Then
                    Return False
                End If

                If (mMinValue <= iI AndAlso iI <= mMaxValue) OrElse (mAlwaysAllowZero AndAlso iI = 0) Then
                    Return True
                Else
                    Return False
                End If
            End Function
        End Class

        Private Class LongValidationControlInfo
            Inherits ValidationControlInfo

            Protected mMinValue As Long
            Protected mMaxValue As Long

            Protected mAlwaysAllowZero As Boolean
            Protected mAllowBlank As Boolean

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal MinValue As Long, ByVal MaxValue As Long, ByVal AlwaysAllowZero As Boolean, ByVal AllowBlank As Boolean)
                MyBase.New(Owner, Ctrl)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    Dim iMaxLen As Integer = 0, iTempMaxLen As Integer

                    ' A negative bound counts its minus sign; bounds -500 and 100 give a limit of
                    ' 4.
                    iTempMaxLen = MinValue.ToString.Length
                    If iTempMaxLen > iMaxLen Then iMaxLen = iTempMaxLen

                    iTempMaxLen = MaxValue.ToString.Length
                    If iTempMaxLen > iMaxLen Then iMaxLen = iTempMaxLen

                    iTB.MaxLength = iMaxLen
                End If

                mMinValue = MinValue
                mMaxValue = MaxValue

                mAlwaysAllowZero = AlwaysAllowZero
                mAllowBlank = AllowBlank
            End Sub

            Public Overrides Sub OnKeyPress(ByVal Ctrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)
                ' The unsigned rule's digit-only key filter, with the minus sign as well.
                e.Handled = Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "-"c)
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    Return mAllowBlank
                End If

                Dim iStr As String = Ctrl.Text

                ' As with the unsigned rule, only ASCII digits, here after an optional minus sign,
                ' reach TryParse.
                If Not System.Text.RegularExpressions.Regex.IsMatch(iStr, "^-?[0123456789]+$") Then
                    Return False
                End If

                Dim iI As Long

                ' Catches text past the Long range, such as "9223372036854775808", that the
                ' pattern alone lets through.
                If Not Long.TryParse(iStr, iI) Then
                    Return False
                End If

                If (mMinValue <= iI AndAlso iI <= mMaxValue) OrElse (mAlwaysAllowZero AndAlso iI = 0) Then
                    Return True
                Else
                    Return False
                End If
            End Function
        End Class

        Private Class ULongValidationControlInfo
            Inherits ValidationControlInfo

            Protected mMinValue As ULong
            Protected mMaxValue As ULong

            Protected mAlwaysAllowZero As Boolean
            Protected mAllowBlank As Boolean

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal MinValue As ULong, ByVal MaxValue As ULong, ByVal AlwaysAllowZero As Boolean, ByVal AllowBlank As Boolean)
                MyBase.New(Owner, Ctrl)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    Dim iMaxLen As Integer = 0, iTempMaxLen As Integer

                    ' With the full ULong range the maximum's text, "18446744073709551615", gives
                    ' a limit of 20.
                    iTempMaxLen = MinValue.ToString.Length
                    If iTempMaxLen > iMaxLen Then iMaxLen = iTempMaxLen

                    iTempMaxLen = MaxValue.ToString.Length
                    If iTempMaxLen > iMaxLen Then iMaxLen = iTempMaxLen

                    iTB.MaxLength = iMaxLen
                End If

                mMinValue = MinValue
                mMaxValue = MaxValue

                mAlwaysAllowZero = AlwaysAllowZero
                mAllowBlank = AllowBlank
            End Sub

            Public Overrides Sub OnKeyPress(ByVal Ctrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)
                ' Same filter as the UInteger rule: only digits and control characters get
                ' through.
                e.Handled = Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar))
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    Return mAllowBlank
                End If

                Dim iStr As String = Ctrl.Text

                If Not System.Text.RegularExpressions.Regex.IsMatch(iStr, "^[0123456789]+$") Then
                    Return False
                End If

                Dim iI As ULong

                If Not ULong.TryParse(iStr, iI) Then
                    Return False
                End If

                If (mMinValue <= iI AndAlso iI <= mMaxValue) OrElse (mAlwaysAllowZero AndAlso iI = 0) Then
                    Return True
                Else
                    Return False
                End If
            End Function
        End Class

        Private Class DoubleValidationControlInfo
            Inherits ValidationControlInfo

            Protected mMinValue As Double
            Protected mMaxValue As Double

            Protected mAlwaysAllowZero As Boolean
            Protected mAllowBlank As Boolean

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal MinValue As Double, ByVal MaxValue As Double, ByVal MaxLength As Integer, ByVal AlwaysAllowZero As Boolean, ByVal AllowBlank As Boolean)
                MyBase.New(Owner, Ctrl)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    iTB.MaxLength = MaxLength
                End If

                mMinValue = MinValue
                mMaxValue = MaxValue

                mAlwaysAllowZero = AlwaysAllowZero
                mAllowBlank = AllowBlank
            End Sub

            Public Overrides Sub OnKeyPress(ByVal Ctrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    Return mAllowBlank
                End If

                Dim iTemp As Double

                ' Double.TryParse follows the current culture's float rules, so exponents and
                ' group separators are accepted ("1e3" is 1000), and the culture's NaN symbol
                ' parses but then fails both range comparisons.
                If Not Double.TryParse(Ctrl.Text, iTemp) Then
                    Return False
                End If

                If (mMinValue <= iTemp AndAlso iTemp <= mMaxValue) OrElse (mAlwaysAllowZero AndAlso iTemp = 0) Then
                    Return True
                Else
                    Return False
                End If
            End Function
        End Class

        Private Class IPAddressValidationControlInfo
            Inherits ValidationControlInfo

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control)
                MyBase.New(Owner, Ctrl)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    iTB.MaxLength = 15 '<-- DIGIT.digit.digit.digit
                End If

                AutoTrim = True
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    ' There is no AllowBlank option for this rule; empty text is always invalid.
                    Return False
                End If

                ' Only this local copy is normalised; the control's text is left as typed.
                Dim iStr As String = Ctrl.Text
                Dim iMatch As System.Text.RegularExpressions.Match

                'strip leading 0's
                iStr = System.Text.RegularExpressions.Regex.Replace(iStr, "((?<![1-9])0+(?=[0-9])|0+(?=[1-9][0-9]))", "")

                'First, regex match the string to see if it has the right format.
                iMatch = System.Text.RegularExpressions.Regex.Match(iStr, "(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)")

                'Make sure you got a match before you compare the value.
                If Not iMatch.Success Then
                    ' The pattern is unanchored, so a match only shows that four dotted octets
                    ' occur somewhere in the text.
                    Return False
                End If

                'If you got a match, then it is a valid IP address, and you can just insert it.
                If iMatch.Value <> iStr Then
                    Return False
                End If

                '-----------------------------------
                'Now... you MUST try to use the 
                'IPAddress.Parse() method to get the 
                'true value. This will handle special 
                'cases.
                '------------------------------------

                Try
                    'Let the framework verify it by parsing and printing the result.
                    iStr = IPAddress.Parse(iStr).ToString
                Catch ex As Exception
                    ' An empty string cannot match the pattern, so a parse failure ends in the
                    ' False below.
                    iStr = ""
                End Try

                'After you parse, you'll need to do the regex match checking AGAIN.
                iMatch = System.Text.RegularExpressions.Regex.Match(iStr, "(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)")

                'Make sure you got a match before you compar the value.
                If Not iMatch.Success Then
                    ' The round-tripped text must again be a plain four-part dotted form; anything
                    ' IPAddress.ToString writes in another shape fails here.
                    Return False
                End If

                'If you got a match, then it is a valid IP address, and you can just insert. 
                If iMatch.Value <> iStr Then
                    Return False
                End If

                ' Valid only when both the stripped text and its round trip through IPAddress are
                ' exactly a dotted quad.
                Return True
            End Function
        End Class

        Private Class DateValidationControlInfo
            Inherits ValidationControlInfo

            Protected mMinValue As DateTime
            Protected mMaxValue As DateTime

            Protected mAllowBlank As Boolean

            Public ReadOnly MaxIntegerLen As Integer

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal MinValue As DateTime, ByVal MaxValue As DateTime, ByVal AllowBlank As Boolean)
                MyBase.New(Owner, Ctrl)

                ' DateTime.ToString uses the current culture's general format, so this limit
                ' depends on the culture running the form; it is the same format AddDate's
                ' DateTime overload writes through InitValue.ToString.
                MaxIntegerLen = Math.Max(DateTime.MaxValue.ToString.Length, DateTime.MinValue.ToString.Length)

                Dim iTB As TextBox = TryCast(Ctrl, TextBox)

                If Not iTB Is Nothing Then
                    iTB.MaxLength = MaxIntegerLen
                End If

                mMinValue = MinValue
                mMaxValue = MaxValue

                mAllowBlank = AllowBlank
            End Sub

            Public Overrides Sub OnKeyPress(ByVal Ctrl As System.Windows.Forms.Control, ByVal e As System.Windows.Forms.KeyPressEventArgs)
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If String.IsNullOrEmpty(Ctrl.Text) Then
                    Return mAllowBlank
                End If

                Dim iTemp As Date

                ' Date.TryParse reads the text with the current culture, the same culture that
                ' formatted the initial value.
                If Not Date.TryParse(Ctrl.Text, iTemp) Then
                    Return False
                End If

                ' Both ends are inclusive with the time of day included: a MaxValue at midnight
                ' rejects text naming a later hour on that same day; there is no AlwaysAllowZero
                ' exception for dates.
                If (mMinValue <= iTemp AndAlso iTemp <= mMaxValue) Then
                    Return True
                Else
                    Return False
                End If
            End Function
        End Class

        Private Class CustomRegExValidationControlInfo
            Inherits ValidationControlInfo

            ''' <summary>
            ''' Kept as text and matched on every validation; a malformed pattern makes
            ''' Regex.IsMatch throw, first during Add.
            ''' </summary>
            Protected mPattern As String

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal Pattern As String)
                MyBase.New(Owner, Ctrl)

                mPattern = Pattern
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                ' Empty text gets no special case here; the pattern alone decides it.
                Return System.Text.RegularExpressions.Regex.IsMatch(Ctrl.Text, mPattern)
            End Function
        End Class

        Private Class CustomValidationControlInfo
            Inherits ValidationControlInfo

            Protected mValidator As CustomValidator
            Protected mReformatter As CustomReformatter

            Public Sub New(ByVal Owner As FormValidator, ByVal Ctrl As Control, ByVal Validator As CustomValidator, ByVal Reformatter As CustomReformatter)
                MyBase.New(Owner, Ctrl)

                mValidator = Validator
                mReformatter = Reformatter
            End Sub

            Public Overrides Function DoValidation(ByVal Ctrl As System.Windows.Forms.Control) As Boolean
                If mValidator Is Nothing Then
                    Return True
                End If

                ' The delegate's result becomes IsValid directly; it receives the control itself,
                ' not just its text.
                Return mValidator(Ctrl)
            End Function

            Public Overrides Function DoReformatting(ByVal Ctrl As Control) As Boolean
                If mReformatter Is Nothing Then
                    Return True
                End If

                ' Runs only from OnLeave when the control is valid; any Text it assigns raises
                ' TextChanged and revalidates.
                Return mReformatter(Ctrl)
            End Function
        End Class

        ''' <summary>
        ''' Receives the state just stored on the rule by Validate.
        ''' </summary>
        Public Delegate Sub ControlValidatedDelegate(ByVal Ctrl As Control, ByVal IsValid As Boolean)
        ''' <summary>
        ''' The returned Boolean is passed back through DoReformatting and ignored by Reformat.
        ''' </summary>
        Public Delegate Function CustomReformatter(ByVal Ctrl As Control) As Boolean
        Public Delegate Function CustomValidator(ByVal Ctrl As Control) As Boolean
        Public Delegate Sub MovingFocusToControlDelegate(ByVal Ctrl As Control)
    End Class
End Namespace
