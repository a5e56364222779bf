' Extends DateTimePicker so it can hold no date. The null state is shown by forcing the base
' format to Custom, using the description text or a single space as the custom format. The
' shadowing Format property remembers the wanted format and applies it only once a date exists.
' The shadowing Value exposes a nullable Date and is the one to read, since the base value still
' holds some date while null. Delete clears the date, and WndProc leaves the null state when the
' drop-down closes or the date changes.
Imports System.ComponentModel
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class VBNullDatePicker
    Inherits DateTimePicker
    Private nullableValue As Date?     '空, 支持数据库的Nullable

    <Description("当日期值为空时显示在控件的文本")> _
    Public Property NullDescriptionText() As String
        Get
            Return m_nullDescriptionText
        End Get
        Set(value As String)
            m_nullDescriptionText = value
            Me.CustomFormat = value
        End Set
    End Property
    Private m_nullDescriptionText As String

    Public Property Format() _
        As DateTimePickerFormat
        Get
            Return m_format
        End Get
        Set(value As DateTimePickerFormat)
            m_format = value
            ' While null the base format must stay Custom, so the format is only stored.
            If CBool(nullableValue.HasValue) Then
                MyBase.Format = value
            End If
        End Set
    End Property
    Private m_format As DateTimePickerFormat = DateTimePickerFormat.[Short]

    Public Sub New()
        SetValueToNullState()
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            SetValueToNullState()
        End If
        MyBase.OnKeyUp(e)
    End Sub

    Private Sub SetValueToNullState()
        nullableValue = Nothing
        MyBase.Format = DateTimePickerFormat.Custom
        CustomFormat = IIf(String.IsNullOrEmpty(m_nullDescriptionText), " ", m_nullDescriptionText)
    End Sub

    Public Shadows Property Value() As Date?
        Get
            Return nullableValue
        End Get
        Set(value As Date?)
            If value Is Nothing Then
                SetValueToNullState()
            Else
                'VBNullDatePicker控件支持Null, 所有的赋值都必须通过VBNullDatePicker.Value作为中介(不支持DateTimePicker.Value的赋值)
                nullableValue = CDate(value)
                MyBase.Format = Me.m_format
                ' Example: a picker cleared while its base value still holds a date, then given
                ' that same date, sees no base change, so ValueChanged is raised directly.
                If MyBase.Value <> CDate(value) Then
                    MyBase.Value = CDate(value)
                Else
                    'VB.NET的DateTimePicker不会主动触发ValueChanged,有时候会遇到麻烦需要调用
                    OnValueChanged(New EventArgs)
                End If
            End If
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_NOTIFY Then
            Dim nmhdr As NMHDR = DirectCast(m.GetLParam(GetType(NMHDR)), NMHDR)

            If nmhdr.Code = DTN_CLOSEUP OrElse nmhdr.Code = -722 Then '-722    DTN_DATETIMECHANGE     date changed OR closup
                ' The user's pick lives in the base value, so it becomes the nullable value and
                ' the stored format is put back.
                nullableValue = MyBase.Value
                MyBase.Format = Me.m_format
                'VB.NET的DateTimePicker不会主动触发ValueChanged,有时候会遇到麻烦需要调用
                OnValueChanged(New EventArgs)
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure NMHDR
        ''' <summary>
        ''' IntPtr keeps the first two fields pointer-sized, matching the header layout in both
        ''' 32-bit and 64-bit processes.
        ''' </summary>
        Public HwndFrom As System.IntPtr
        Public IdFrom As System.IntPtr
        Public Code As Integer
    End Structure

    Private Const WM_NOTIFY As Integer = &H4E '$004E;
    Private Const DTN_CLOSEUP As Integer = -746
End Class
