Imports LorroZo.ConstantsAndStructures.TELTANOREnumerations

Namespace Global.LorroZo.GUI.Controls

    ''' <summary>
    ''' The suite's text box: it can be made read-only through Editable, takes a colour of its own
    ''' while it has the focus, and can force the case of what is typed.
    ''' </summary>
    Public Class TELTANORTextBox
        Inherits TextBox

        ''' <summary>
        ''' _editable mirrors ReadOnly; _backColor is the resting colour, kept apart because
        ''' MyBase.BackColor also shows the focus and uneditable colours.
        ''' </summary>
        Private _editable As Boolean = True
        Private _backColor As Color = SystemColors.Window

        Public Property AllowNegativeNumbers As Boolean
        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property HasAssociateLabel As Boolean
        Public Property ContentSpec As TELTANORTextSpec
        Public Property MoneyPrecision As Integer
        Public Property StripTabsAndNewlinesFromClipboardText As Boolean
        Public Property StripTabsFromClipboardText As Boolean
        Public Property BackColorOnFocus As Color = Color.AliceBlue
        Public Property BackColorOnUnEditable As Color = Color.LemonChiffon
        Public Property ChangeBackColorOnFocus As Boolean

        Public Property Editable As Boolean
            Get
                Return _editable
            End Get
            Set(ByVal value As Boolean)
                _editable = value
                [ReadOnly] = Not value
                ' The colour goes through MyBase so _backColor is kept; making the box editable
                ' again restores the last colour set through BackColor.
                MyBase.BackColor = If(value, _backColor, BackColorOnUnEditable)
            End Set
        End Property

        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As Color)
                ' Every colour set from outside becomes the resting colour; set while the box is
                ' not editable, it shows at once and stays until Editable is next set.
                _backColor = value
                MyBase.BackColor = value
            End Set
        End Property

        Public Property EnforceUpperCase As Boolean
            Get
                Return CharacterCasing = CharacterCasing.Upper
            End Get
            Set(ByVal value As Boolean)
                ' False undoes only upper case: with lower case in force, EnforceUpperCase = False
                ' leaves it lower. True replaces whatever casing was in force.
                If value Then CharacterCasing = CharacterCasing.Upper Else If CharacterCasing = CharacterCasing.Upper Then CharacterCasing = CharacterCasing.Normal
            End Set
        End Property

        Public Property EnforceLowerCase As Boolean
            Get
                Return CharacterCasing = CharacterCasing.Lower
            End Get
            Set(ByVal value As Boolean)
                ' The mirror of EnforceUpperCase: False resets to Normal only when lower case is
                ' the one in force.
                If value Then CharacterCasing = CharacterCasing.Lower Else If CharacterCasing = CharacterCasing.Lower Then CharacterCasing = CharacterCasing.Normal
            End Set
        End Property

        Public Property EnforceNormalCase As Boolean
            Get
                Return CharacterCasing = CharacterCasing.Normal
            End Get
            Set(ByVal value As Boolean)
                ' False does nothing, since there is no single casing to turn to.
                If value Then CharacterCasing = CharacterCasing.Normal
            End Set
        End Property

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            ' The focus colour needs both ChangeBackColorOnFocus and an editable box, so a
            ' read-only box keeps BackColorOnUnEditable while focused.
            If ChangeBackColorOnFocus AndAlso _editable Then MyBase.BackColor = BackColorOnFocus
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            ' Leaving restores the resting colour on any editable box, whether or not the focus
            ' colour was applied; a read-only box keeps its uneditable colour.
            If _editable Then MyBase.BackColor = _backColor
            MyBase.OnLeave(e)
        End Sub

    End Class

    ''' <summary>
    ''' The suite's combo box. With Editable False the user cannot change the choice; the program
    ''' still can.
    ''' </summary>
    Public Class TELTANORComboBox
        Inherits ComboBox

        ''' <summary>
        ''' These play the same parts as in TELTANORTextBox.
        ''' </summary>
        Private _editable As Boolean = True
        Private _backColor As Color = SystemColors.Window

        Public Property AssociateLabel As Label
        Public Property AssociateLabelAutoSize As Boolean
        Public Property AssociateLabelHighlightOnFocus As Boolean
        Public Property AssociateLabelPadding As Integer
        Public Property AssociateLabelPosition As TELTANORCaptionlabelPosition
        Public Property AssociateLabelText As String
        Public Property HasAssociateLabel As Boolean
        Public Property GrowOnGotFocus As Boolean
        Public Property GrowToFit As TELTANORControlGrowToFitSpecs
        Public Property IsMasterFile As Boolean
        Public Property BackColorOnUnEditable As Color = Color.LemonChiffon

        Public Property Editable As Boolean
            Get
                Return _editable
            End Get
            Set(ByVal value As Boolean)
                _editable = value
                ' Here not editable means disabled, so the control also cannot take the focus or
                ' open its list.
                Enabled = value
                ' As in the text box, the colour goes through MyBase so the resting colour in
                ' _backColor survives.
                MyBase.BackColor = If(value, _backColor, BackColorOnUnEditable)
            End Set
        End Property

        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As Color)
                ' The resting colour that Editable = True brings back.
                _backColor = value
                MyBase.BackColor = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A DateTimePicker whose only addition is ZERO_DATE, equal to the control's MinimumDateTime.
    ''' </summary>
    Public Class TELTANORDateTimePicker2
        Inherits DateTimePicker

        ''' <summary>
        ''' The date that stands for "no date": the earliest date the picker takes.
        ''' </summary>
        Public Const ZERO_DATE As Date = #1/1/1753#
    End Class

End Namespace
