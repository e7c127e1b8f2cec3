''' <summary>
''' Holds a document's header data behind plain get/set properties: facility code and name, meal
''' service day, author, address, dates and version. Initialize assigns a fresh "DOC_" identifier,
''' clears the text fields, sets the day to today and records the application version. The
''' constructor does none of this, so the fields stay unset until Initialize runs. SetDocument lets
''' the user edit code, name, day and author in a modal dialog. It copies the values back only when
''' the dialog returns OK.
''' </summary>
Public Class MSP_Document
    Inherits MSP_Base

    Public DefaultShisetsuCode As String = ""
    Public DefaultShisetsuName As String = "新規施設"
    Public DefaultAddress As String = ""
    Public DefaultMealServiceDay As DateTime = Today
    Public DefaultAuthor As String = ""

    ''' <summary>
    ''' The settings file is DOC.ini under SET\INI next to the executable, and its path is fixed
    ''' when the object is created.
    ''' </summary>
    Private INI As String = "DOC.ini"
    Private IniDirectory As String = Application.StartupPath & "\SET\INI"
    Private IniFile As New IniFile8.IniFile(System.IO.Path.Combine(IniDirectory, INI))

    Public Sub New()

    End Sub

    Public Sub Initialize()

        ' The ID is the "DOC_" prefix followed by the value from General.GetID.
        _ID = "DOC_" & General.GetID()
        _ShisetsuCode = ""
        _ShisetsuName = ""
        _MealServiceDay = Today
        _Author = ""
        _DateOfUpdate = ""
        _DateOfAQpproval = ""
        _Address = ""

        _Version = General.GetApplicationVersion()

    End Sub


    Private _ID As String
        Property ID As String
            Get
                Return _ID
            End Get
            Set(value As String)
                _ID = value
            End Set
        End Property

    Private _ShisetsuCode As String
        Property ShisetsuCode As String
            Get
                Return _ShisetsuCode
            End Get
            Set(value As String)
                _ShisetsuCode = value
            End Set
        End Property

    Private _ShisetsuName As String
        Property ShisetsuName As String
            Get
                Return _ShisetsuName
            End Get
            Set(value As String)
                _ShisetsuName = value
            End Set
        End Property

    Private _MealServiceDay As DateTime
        Property MealServiceDay As DateTime
            Get
                Return _MealServiceDay
            End Get
            Set(value As DateTime)
                _MealServiceDay = value
            End Set
        End Property

    Private _Author As String
        Property Author As String
            Get
                Return _Author
            End Get
            Set(value As String)
                _Author = value
            End Set
        End Property

    Private _DateOfUpdate As String
        Property DateOfUpdate As String
            Get
                Return _DateOfUpdate
            End Get
            Set(value As String)
                _DateOfUpdate = value
            End Set
        End Property

    Private _DateOfAQpproval As String
        Property DateOfAQpproval As String
            Get
                Return _DateOfAQpproval
            End Get
            Set(value As String)
                _DateOfAQpproval = value
            End Set
        End Property

        Private _Version As String
        Property Version As String
            Get
                Return _Version
            End Get
            Set(value As String)
                _Version = value
            End Set
        End Property

    Private _Address As String
    Property Address As String
        Get
            Return _Address
        End Get
        Set(value As String)
            _Address = value
        End Set
    End Property

   Sub SetDocument()

        Using frm As New frmSetDocument

            With frm
                .txtShisetsuCode.Text = _ShisetsuCode
                .txtShisetsuName.Text = _ShisetsuName
                ' The DateTime is converted to text implicitly for the picker.
                .dtpMealServiceDay.Text = _MealServiceDay
                .txtAuthor.Text = _Author
            End With

            ' Cancelling leaves every field as it was. Address, update date, approval date and
            ' version are never edited here.
            If frm.ShowDialog = DialogResult.OK Then

                With frm
                    _ShisetsuCode = .txtShisetsuCode.Text
                    _ShisetsuName = .txtShisetsuName.Text
                    ' The picked date is formatted as yyyy-MM-dd and converted back to DateTime,
                    ' so any time of day is dropped. For example, a value at 2 p.m. is stored as
                    ' midnight of the same day.
                    _MealServiceDay = .dtpMealServiceDay.Value.ToString("yyyy-MM-dd")
                    _Author = .txtAuthor.Text
                End With

            End If

        End Using

    End Sub

End Class
