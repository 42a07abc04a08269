' Wraps an editable ComboBox in a container control that lets the user pick or type a font size
' and reports each committed size through events. m_PopulateList rebuilds the list from SizeStart,
' SizeEnd and SizeIncrement. DoneTyping commits user input on Enter, on a list pick or when the
' control loses focus, while code sets the size through the SelectedFontSize setter. The two paths
' share m_blnPropertyChange, which mutes the selection handler while code writes the combo text,
' and m_sngLastValidSize, which DoneTyping uses both to skip unchanged text and to restore the
' text after input that is not a number. Failures are shown as modal message boxes by the
' HandleError overloads.
Imports System.Windows.Forms
Imports System.Drawing

Public Class SizeDropDown
    Inherits ContainerControl

    ''' <summary>
    ''' The SetBy events are raised on every commit, even when the size is unchanged; DoneTyping
    ''' raises the ByClick pair for user input and the SelectedFontSize setter raises the ByProperty
    ''' pair.
    ''' </summary>
    Public Event SelectedSizeSetByClick(ByVal sender As Object, ByVal NewFontSize As Single)
    Public Event SelectedSizeSetByProperty(ByVal sender As Object, ByVal NewFontSize As Single)

    ''' <summary>
    ''' The ChangedBy events are raised only when the committed text differs from the text before
    ''' it, compared as strings.
    ''' </summary>
    Public Event SelectedSizeChangedByClick(ByVal sender As Object, ByVal NewFontSize As Single)
    Public Event SelectedSizeChangedByProperty(ByVal sender As Object, ByVal NewFontSize As Single)

    ''' <summary>
    ''' True while the SelectedFontSize setter or DoneTyping writes the combo text, so that write is
    ''' not handled as user input by SelectedValueChanged.
    ''' </summary>
    Protected m_blnPropertyChange As Boolean = False

    'Data Members
    Dim WithEvents cmbSize As ComboBox
    ''' <summary>
    ''' Last size DoneTyping accepted; it is the fallback for text that does not parse and the value
    ''' unchanged text is compared against. It starts at 8 until the first commit.
    ''' </summary>
    Dim m_sngLastValidSize As Single = 8

    ''' <summary>
    ''' Range and step for the generated list; m_PopulateList combines them with a fixed run of
    ''' whole sizes up to 12.
    ''' </summary>
    Dim m_sngSizeStart As Single = 2
    Dim m_sngSizeEnd As Single = 72
    Dim m_sngSizeIncrement As Single = 2

    Public Sub New()
        Try
            'Get everything initialized
            Me.Name = "SizeDropDown"

            ' Assigning the WithEvents field here hooks the KeyDown and SelectedValueChanged
            ' handlers below to this combo.
            cmbSize = New ComboBox
            cmbSize.Name = "cmbSize"

            'Tell the ComboBox how to behave
            cmbSize.Dock = DockStyle.Fill
            ' DropDown style keeps the text editable, so sizes outside the list can be typed;
            ' DoneTyping validates them.
            cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            cmbSize.MaxDropDownItems = 30
            ' Unsorted, so items keep the order m_PopulateList adds them in.
            cmbSize.Sorted = False

            Me.Controls.Add(cmbSize)

            'Fill the dropdowns
            m_PopulateList()

            ' Selecting the first item, SizeStart (2 by default), raises SelectedValueChanged with
            ' the flag clear, so DoneTyping runs and commits it as the starting size.
            If cmbSize.Items.Count > 0 Then
                cmbSize.SelectedIndex = 0
            End If


            ' The Resize handler then trims the height to the combo's, so only the width of 75
            ' sticks.
            Me.Size = New Size(75, 50)
        Catch exError As Exception
            HandleError( _
                       "Error Initializing Control", _
                       exError, _
                       "", _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Error, _
                       MessageBoxDefaultButton.Button3 _
                       )
        End Try
    End Sub

    Public Property SizeStart() As Single
        Get
            Return m_sngSizeStart
        End Get
        Set(ByVal Value As Single)
            ' Zero and negative values are ignored; any accepted value rebuilds the list at once,
            ' so setting start, end and step one after another rebuilds it three times.
            If (Value > 0) Then
                m_sngSizeStart = Value
                m_PopulateList()
            End If
        End Set
    End Property

    Public Property SizeEnd() As Single
        Get
            Return m_sngSizeEnd
        End Get
        Set(ByVal Value As Single)
            If (Value > 0) Then
                m_sngSizeEnd = Value
                m_PopulateList()
            End If
        End Set
    End Property

    Public Property SizeIncrement() As Single
        Get
            Return m_sngSizeIncrement
        End Get
        Set(ByVal Value As Single)
            ' A non-positive step is rejected here, so the For loop in m_PopulateList always
            ' advances.
            If (Value > 0) Then
                m_sngSizeIncrement = Value
                m_PopulateList()
            End If
        End Set
    End Property

    'Populate combobox with common sizes as well as incremental sizes
    Private Sub m_PopulateList()
        Dim Increment As Single
        ' The current text is saved because clearing the items can reset the selection and text;
        ' it is written back at the end even if it is no longer in the list.
        Dim strTempText As String = cmbSize.Text
        cmbSize.Items.Clear()

        ' First run: every whole step of 1 from SizeStart up to 12. With the defaults this adds 2,
        ' 3, … 12, eleven items; if SizeStart is above 12 it adds none.
        Increment = SizeStart
        Do While (Increment <= 12)
            cmbSize.Items.Add(Increment)
            Increment += 1
        Loop

        ' Second run: SizeStart to SizeEnd by SizeIncrement, skipping values already present. With
        ' the defaults (2 to 72, step 2) the values 2 to 12 exist, so 14, 16, … 72 are appended,
        ' giving 41 items. If SizeStart exceeds SizeEnd, this loop adds nothing.
        For Increment = SizeStart To SizeEnd Step SizeIncrement
            ' Contains compares the boxed Single values with Equals, so 4 from this loop matches
            ' the 4 added above.
            If Not cmbSize.Items.Contains(Increment) Then
                cmbSize.Items.Add(Increment)
            End If
        Next Increment

        cmbSize.Text = strTempText
    End Sub

    Public Property SimpleDropDown() As Boolean
        Get
            Try
                If (Not (cmbSize Is Nothing)) Then
                    ' Only Simple reads as True; any other style reads as False, and so does a
                    ' missing combo, because Boolean defaults to False.
                    If (cmbSize.DropDownStyle = ComboBoxStyle.Simple) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch exError As Exception
                HandleError( _
                            "Error Getting SimpleDropDown Property", _
                            exError, _
                            "Combo DropDownSyle: " & cmbSize.DropDownStyle, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                If (Not (cmbSize Is Nothing)) Then
                    If (Value = True) Then
                        cmbSize.DropDownStyle = ComboBoxStyle.Simple
                    Else
                        cmbSize.DropDownStyle = ComboBoxStyle.DropDown
                    End If
                End If
            Catch exError As Exception
                HandleError( _
                            "Error Setting SimpleDropDown Property", _
                            exError, _
                            "Value to set: " & Value.ToString & "Combo DropDownSyle: " & cmbSize.DropDownStyle, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
            End Try
        End Set
    End Property

    Public Property MaxDropDownItems() As Integer
        Get
            Try
                If (Not (cmbSize Is Nothing)) Then
                    ' Returns 0, the Integer default, when there is no combo.
                    Return cmbSize.MaxDropDownItems
                End If
            Catch exError As Exception
                HandleError( _
                            "Error Getting MaxDropDownItems Property", _
                            exError, _
                            "Combo MaxDropDownItems: " & cmbSize.MaxDropDownItems, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' ComboBox accepts MaxDropDownItems only from 1 to 100, so values outside that range
            ' are dropped without an error.
            If (Value > 0 And Value < 101) Then cmbSize.MaxDropDownItems = Value
            Try
                If (Not (cmbSize Is Nothing) _
                       AndAlso Value >= 1 And Value <= 100) Then cmbSize.MaxDropDownItems = Value
            Catch exError As Exception
                HandleError( _
                            "Error Setting MaxDropDownItems Property", _
                            exError, _
                            "Value to set: " & Value.ToString & "Combo MaxDropDoenItems: " & cmbSize.MaxDropDownItems, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
            End Try
        End Set
    End Property

    Public Property SelectedFontSize() As Single
        Get
            Try
                If (Not (cmbSize Is Nothing)) Then
                    Try
                        ' The text is parsed on every read, so a size that is typed but not yet
                        ' committed by DoneTyping is already returned. Non-numeric text such as
                        ' abc makes CType throw InvalidCastException, and the last committed size
                        ' is returned instead.
                        Return CType(cmbSize.Text, Single)
                    Catch exceptSizeCast As InvalidCastException
                        Return m_sngLastValidSize
                    Catch exError As Exception
                        HandleError( _
                                    "Error Getting SelectedFontSize Property", _
                                    exError, _
                                    "Combo Text: " & cmbSize.Text, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error, _
                                    MessageBoxDefaultButton.Button3 _
                                    )
                    End Try
                End If
            Catch exError As Exception
                HandleError( _
                            "Error Getting SelectedFontName Property", _
                            exError, _
                            "Combo Text: " & cmbSize.Text, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
            End Try
        End Get
        Set(ByVal Value As Single)
            Try
                ' Negative values are ignored; zero is accepted.
                If (Not (cmbSize Is Nothing)) And Value >= 0 Then
                    Dim strTempText As String
                    Try
                        strTempText = cmbSize.Text
                        ' Raising the flag first keeps the SelectedValueChanged caused by this
                        ' write from running DoneTyping and firing the ByClick events.
                        m_blnPropertyChange = True

                        ' The Single is written as its string form, so the change test below
                        ' compares strings: text 08 replaced by 8 counts as a change, while 8
                        ' replaced by 8 does not.
                        cmbSize.Text = Value
                        RaiseEvent SelectedSizeSetByProperty(Me, Value)
                        ' m_sngLastValidSize is left as it is here; only DoneTyping writes it.
                        If ((strTempText <> cmbSize.Text)) Then RaiseEvent SelectedSizeChangedByProperty(Me, Value)

                    Catch exError As Exception
                        HandleError( _
                                    "Error Setting SelectedFontName Property", _
                                    exError, _
                                    "Combo Text: " & cmbSize.Text & "  Value to set: " & Value & cm_strSectionSeparator, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error, _
                                    MessageBoxDefaultButton.Button3 _
                                    )
                    Finally
                        ' The flag is cleared in both Finally blocks, so a failure while writing
                        ' cannot leave user picks muted.
                        m_blnPropertyChange = False
                    End Try
                End If
            Catch exError As Exception
                HandleError( _
                            "Error Setting SelectedFontName Property", _
                            exError, _
                            "Combo Text: " & cmbSize.Text & "Value to set: " & Value, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
            Finally
                m_blnPropertyChange = False
            End Try
        End Set
    End Property

    Private Sub SizeDropDown_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Not cmbSize Is Nothing Then
                ' Pins the control's height to the combo's so no space shows below it; the width
                ' is left to the caller.
                Me.Height = cmbSize.Height
            End If
        Catch exResize As Exception
            If (cmbSize Is Nothing) Then
                HandleError( _
                        "Error Resizing Control", _
                        exResize, _
                        "Control Height: " & Me.Height & "  Combo has not been instantaniated yet", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error, _
                        MessageBoxDefaultButton.Button3 _
                        )
            Else
                HandleError( _
                        "Error Resizing Control", _
                        exResize, _
                        "Control Height: " & Me.Height & "  Combo Height: " & cmbSize.Height, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error, _
                        MessageBoxDefaultButton.Button3 _
                        )
            End If
        End Try
    End Sub

    Private Sub cmbSize_KeyDown( _
                                ByVal sender As System.Object, _
                                ByVal e As System.Windows.Forms.KeyEventArgs _
                                ) Handles cmbSize.KeyDown
        ' Enter commits the typed text; other keys only edit it.
        If e.KeyCode = Keys.Enter Then DoneTyping()
    End Sub

    Private Sub cmbSize_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSize.SelectedValueChanged
        ' Skips selection changes made while code holds the flag, so only user picks commit
        ' through here.
        If Not m_blnPropertyChange Then DoneTyping()
    End Sub

    Private Sub SizeDropDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Leaving the control commits whatever was typed, so a size is validated even if the user
        ' never presses Enter.
        DoneTyping()
    End Sub

    Private Sub DoneTyping()
        'Don't do anything if there's been no change
        If (cmbSize.Text = m_sngLastValidSize.ToString) Then Exit Sub

        Dim intSelectionStart As Integer
        Dim intSelectionLength As Integer

        Try
            If (Not (cmbSize Is Nothing)) Then
                Try
                    'Get the caret position
                    intSelectionStart = cmbSize.SelectionStart
                    ' The caret and selection are saved because writing Text moves them; they are
                    ' put back once the normalized text is written.
                    intSelectionLength = cmbSize.SelectionLength

                    ' This write selects a matching list item; the flag keeps that from committing again.
                    m_blnPropertyChange = True
                    'These brackets attempt to do a conversion to see if the thing will throw an exception.
                    cmbSize.Text = (CType(cmbSize.Text, Single))
                    ' Reaching here means the text parsed, and writing the Single back normalizes
                    ' it: 010 becomes 10, and 12.50 becomes 12.5.
                    cmbSize.SelectionLength = intSelectionLength
                    cmbSize.SelectionStart = intSelectionStart

                    RaiseEvent SelectedSizeSetByClick(Me, CType(cmbSize.Text, Single))
                    ' Compared as strings with the last committed size. With 8 committed, typing
                    ' 8.0 passes the early exit, normalizes to 8, and raises only the Set event.
                    If CType(m_sngLastValidSize, String) <> cmbSize.Text Then _
                        RaiseEvent SelectedSizeChangedByClick(Me, CType(cmbSize.Text, Single))
                    ' Only a successful parse updates the fallback value.
                    m_sngLastValidSize = CType(cmbSize.Text, Single)

                Catch be As InvalidCastException
                    ' Unparsable text such as abc is replaced with the last committed size, and
                    ' only the Set event is raised, carrying that unchanged size.
                    cmbSize.Text = (CType((CType(m_sngLastValidSize, String)), Single))
                    RaiseEvent SelectedSizeSetByClick(Me, CType(cmbSize.Text, Single))
                Catch ae As ArgumentException
                    ' ArgumentException gets the same handling as a failed cast.
                    cmbSize.Text = (CType((CType(m_sngLastValidSize, String)), Single))
                    RaiseEvent SelectedSizeSetByClick(Me, CType(cmbSize.Text, Single))
                Catch exError As Exception
                    HandleError( _
                            "Error Changing Value By User Input", _
                            exError, _
                            "Combo Text: " & cmbSize.Text, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error, _
                            MessageBoxDefaultButton.Button3 _
                            )
                Finally
                    ' Cleared however the block ends, so later user picks still reach DoneTyping.
                    m_blnPropertyChange = False
                End Try
            End If
        Catch exError As Exception
            HandleError( _
                    "Error Changing Value By User Input", _
                    exError, _
                    "Combo Text: " & cmbSize.Text, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error, _
                    MessageBoxDefaultButton.Button3 _
                    )
        End Try
    End Sub
#Region " Error Handling "
    ' These are the layout parameters for the string.

    ' Marks a new node.
    Private Const cm_strEntryHeader As String = "LogEntry( "
    Private Const cm_strEntryEnder As String = " )"
    Private Const cm_strNewNode As String = "(NewNode) "
    Private Const cm_strLastNode As String = "(LastNode) "

    Private Const cm_strNewNodeSymbol As String = "+"
    Private Const cm_strLastNodeSymbol As String = "-"

    ''' <summary>
    ''' Separator placed between sections of the error string; the SelectedFontSize setter also
    ''' appends it to its data text.
    ''' </summary>
    Private Const cm_strSectionSeparator As String = "  "

    Private Const cm_strAllDataHeader As String = "HEntry Data: { "
    Private Const cm_strAllDataEnder As String = " }"

    ' Other data, not related to the error itself but needed for logging.
    Private Const cm_strDataHeader As String = "HData: """
    ''' <summary>
    ''' Each header and ender pair wraps one section: m_ErrorToString uses the error data, exception
    ''' and data pairs, and HandleError uses the MSG pairs.
    ''' </summary>
    Private Const cm_strDataEnder As String = """"

    ' The ERR object of the running program.
    Private Const cm_strErrorDataHeader As String = "HError Data: """
    Private Const cm_strErrorDataEnder As String = """"
    Private Const cm_strDateTimeHeader As String = "HDateTime: """
    Private Const cm_strDateTimeEnder As String = """"
    Private Const cm_strExceptionHeader As String = "HException String: """
    Private Const cm_strExceptionEnder As String = """"
    Private Const cm_strCategoryHeader As String = "HEntry Category: """
    Private Const cm_strCategoryEnder As String = """"
    Private Const cm_strLastDllHeader As String = "HLast DLL Error: """
    Private Const cm_strLastDllEnder As String = """"""
    Private Const cm_strErrorNumberHeader As String = "HError Number: """
    Private Const cm_strErrorNumberEnder As String = """"""
    Private Const cm_strMessageHeader As String = "HMessage: """
    Private Const cm_strMessageEnder As String = """"
    Private Const cm_strIDHeader As String = "Entry ID: """
    Private Const cm_strIDEnder As String = """"
    Private Const cm_strMSGDataHeader As String = "Data: """
    Private Const cm_strMSGDataEnder As String = """"
    Private Const cm_strMSGErrorHeader As String = "Error: """
    Private Const cm_strMSGErrorEnder As String = """"
    ''' <summary>
    ''' Builds the error section of the message box: the error data header, the exception's ToString
    ''' in quotes, the extra data when any is given, and finally the closing marker.
    ''' </summary>
    Private Function m_ErrorToString( _
         ByVal exException As Exception, _
         Optional ByVal ExtraData As String = "" _
         ) As String

        Dim strReturn As String = ""

        strReturn = cm_strErrorDataHeader & cm_strSectionSeparator & cm_strExceptionHeader & exException.ToString & cm_strExceptionEnder
        If ExtraData.Length > 0 Then strReturn &= cm_strSectionSeparator & cm_strDataHeader & ExtraData & cm_strDataEnder
        strReturn &= cm_strSectionSeparator & cm_strAllDataEnder

        Return strReturn
    End Function

    ''' <summary>
    ''' Same layout as the Exception overload, with the exception taken from the ErrObject through
    ''' GetException.
    ''' </summary>
    Private Function m_ErrorToString( _
         ByVal errError As ErrObject, _
         Optional ByVal ExtraData As String = "" _
         ) As String

        Dim strReturn As String = ""

        strReturn = cm_strErrorDataHeader & cm_strSectionSeparator & cm_strExceptionHeader & errError.GetException.ToString & cm_strExceptionEnder
        If ExtraData.Length > 0 Then strReturn &= cm_strSectionSeparator & cm_strDataHeader & ExtraData & cm_strDataEnder
        strReturn &= cm_strSectionSeparator & cm_strAllDataEnder

        Return strReturn
    End Function

    ' Error uses this function to display modal messages, if allowed.
    Public Function HandleError( _
        ByVal Message As String, _
        ByVal errError As ErrObject, _
        Optional ByVal strData As String = "", _
        Optional ByVal MessageButtons As MessageBoxButtons = MessageBoxButtons.AbortRetryIgnore, _
        Optional ByVal MessageIcon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button3 _
        ) _
        As DialogResult
        Dim dlResult As DialogResult
        ' The data line is added only when strData has text; the formatted error always follows on
        ' its own line.
        If (strData.Length > 0) Then Message &= vbNewLine & cm_strMSGDataHeader & strData & cm_strMSGDataEnder
        Message &= vbNewLine & cm_strMSGErrorHeader & m_ErrorToString(errError) & cm_strMSGErrorEnder
        ' Shows a modal box titled with Application.ProductName and returns the button the user
        ' pressed; the callers in this class pass OK and ignore the result.
        dlResult = MessageBox.Show( _
                                   Message, _
                                   Application.ProductName, _
                                   MessageButtons, _
                                   MessageIcon, _
                                   DefaultButton _
                                   )
        Return dlResult
    End Function

    ' Error uses this function to display modal messages, if allowed.
    Public Function HandleError( _
        ByVal Message As String, _
        ByVal exException As Exception, _
        Optional ByVal strData As String = "", _
        Optional ByVal MessageButtons As MessageBoxButtons = MessageBoxButtons.AbortRetryIgnore, _
        Optional ByVal MessageIcon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button3 _
         ) _
        As DialogResult
        Dim dlResult As DialogResult
        If (strData.Length > 0) Then Message &= vbNewLine & cm_strMSGDataHeader & strData & cm_strMSGDataEnder
        Message &= vbNewLine & cm_strMSGErrorHeader & m_ErrorToString(exException) & cm_strMSGErrorEnder
        dlResult = MessageBox.Show( _
                                   Message, _
                                   Application.ProductName, _
                                   MessageButtons, _
                                   MessageIcon, _
                                   DefaultButton _
                                   )
        Return dlResult
    End Function

    ''' <summary>
    ''' Shows the message alone, with no data or error section added.
    ''' </summary>
    Public Function HandleError(ByVal Message As String, _
                            Optional ByVal strData As String = "", _
                            Optional ByVal MessageButtons As MessageBoxButtons = MessageBoxButtons.AbortRetryIgnore, _
                            Optional ByVal MessageIcon As MessageBoxIcon = MessageBoxIcon.Error, _
                            Optional ByVal DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button3 _
                             ) _
    As DialogResult
        Dim dlResult As DialogResult

        dlResult = MessageBox.Show( _
                                   Message, _
                                   Application.ProductName, _
                                   MessageButtons, _
                                   MessageIcon, _
                                   DefaultButton _
                                   )

        Return dlResult
    End Function

#End Region


End Class
