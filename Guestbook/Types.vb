Namespace Guestbook.Types

    ''' <summary>
    ''' A company (identity) of the new database's Company table.
    ''' </summary>
    Public Class Company
        Public ID As String
        Public Name As String
        Public LogoSelfService As String
        Public LogoLabel As String
        Public LogoParking As String
        Public EmployeePath As String
        Public UserName As String
        Public Password As String
        Public SchemaPath As String
        Public ObjectCategoryName As String
        Public Installation As String
        Public Card As String
        Public Version As String
        Public ListMode As String
        Public SizeMode As String
        Public Separator As Char
        Public Login As Boolean
        Public Schema As Boolean
        Public ObjectCategory As Boolean
        Public TimeOut As Boolean
        Public TimeOutSec As Integer
    End Class

    ''' <summary>
    ''' One of the sixteen registration fields, keyed by StoreIndex.
    ''' </summary>
    Public Class Field
        Public StoreIndex As Integer
        Public DisplayOrder As Integer
        Public FieldType As Integer
        Public ListMode As Integer
        Public ListFileFieldStart As Integer
        Public Name As String
        Public ListText As String
        Public ListFile As String
        Public ListFileFields As String
        Public ListFileFieldSep As String
        Public IsInUse As Boolean
        Public IsObligatory As Boolean
        Public IsAdministration As Boolean
        Public IsEmployee As Boolean
        Public IsSearchField As Boolean
    End Class

    ''' <summary>
    ''' A field's texts in one culture.
    ''' </summary>
    Public Class FieldText
        Public Culture As String
        Public Text As String
        Public HelpText As String
        Public DefaultText As String
        Public YesButton As String
        Public NoButton As String
        Public StoreIndex As Integer
    End Class

    ''' <summary>
    ''' A language of the self-service screens, keyed by its culture name.
    ''' </summary>
    Public Class Language
        Public ID As String
        Public Name As String
        Public WelcomeText As String
        Public WelcomeHelpText As String
        Public Text As String
        Public HelpText As String
        Public NextButton As String
        Public DeleteButton As String
        Public SpaceButton As String
        Public BackButton As String
        Public Message As String
        Public IsUserdefined As Boolean
        Public IsInUse As Boolean
        Public DisplayOrder As Integer
        Public Language As Globalization.CultureInfo
        Public ModifiedDate As Date
    End Class

    ''' <summary>
    ''' The general settings row of the new database.
    ''' </summary>
    Public Class Settings
        Public Id As Integer
        Public AutoCheckoutValue As Integer
        Public AutoDeleteValue As Integer
        Public SelfServiceImageSize As Integer
        Public Groups As String
        Public EvakFilePath As String
        Public SelfServicePasswordValue As String
        Public PrintParkingField As String
        Public SelfServiceStartupLng As String
        Public SelfServiceImagePath As String
        Public AutoDelete As Boolean
        Public AutoCheckOut As Boolean
        Public PrintIfField As Boolean
        Public PrintLabel As Boolean
        Public PrintParking As Boolean
        Public TouchScreen As Boolean
        Public Recognition As Boolean
        Public SelfServicePassword As Boolean
        Public SelfServiceImage As Boolean
    End Class

    ''' <summary>
    ''' The actions of the barcode reader.
    ''' </summary>
    Public Class Barcodes
        Public ID As Integer
        Public AdminCheckIn As Integer
        Public AdminCheckOut As Integer
        Public AdminPreChecked As Integer
        Public SelfCheckIn As Integer
        Public SelfCheckOut As Integer
        Public SelfPreChecked As Integer

        Private Shared LastBarCodeID As Long
        Private Shared ReadOnly BarCodeLock As New Object

        ''' <summary>
        ''' A new barcode id: the milliseconds since year 1, raised by one where the last id was
        ''' given in the same millisecond, so each call gives another id. Fourteen digits.
        ''' </summary>
        Public Shared Function CreateBarCodeID() As String
            SyncLock BarCodeLock
                LastBarCodeID = Math.Max(DateTime.Now.Ticks \ TimeSpan.TicksPerMillisecond, LastBarCodeID + 1)
                Return LastBarCodeID.ToString()
            End SyncLock
        End Function
    End Class

    ''' <summary>
    ''' The image of one label type (0 visitor, 1 parking).
    ''' </summary>
    Public Class LabelSetting
        Public Type As Integer
        Public ImageAlignment As Integer
        Public ImagePath As String
    End Class

    ''' <summary>
    ''' One printed line of a label.
    ''' </summary>
    Public Class LabelLines
        Public Type As Integer
        Public LineNo As Integer
        Public Value As Short
        Public Text As String
        Public Prefix As Boolean
        Public Font As System.Drawing.Font
    End Class

    ''' <summary>
    ''' A saved search.
    ''' </summary>
    Public Class Search
        Public Id As String
        Public Name As String
        Public SQLCommandText As String
        Private Options As New List(Of String)

        ''' <summary>
        ''' Reads the options of the old database, where they are separated by "$".
        ''' </summary>
        Public Sub OptionsFromOldString(ByVal oldOptions As String)
            Options = New List(Of String)(oldOptions.Split("$"c))
        End Sub

        ''' <summary>
        ''' The options as the new database holds them, one a line.
        ''' </summary>
        Public Function OptionsToString() As String
            Return String.Join(Environment.NewLine, Options.ToArray())
        End Function
    End Class

    ''' <summary>
    ''' A visit, with the values of the sixteen fields.
    ''' </summary>
    Public Class Entry
        Public Id As String
        Public Barcode As String
        Public GroupId As String
        Public VisitArrangement As String
        Public CompanyId As String
        Public Value1 As String
        Public Value2 As String
        Public Value3 As String
        Public Value4 As String
        Public Value5 As String
        Public Value6 As String
        Public Value7 As String
        Public Value8 As String
        Public Value9 As String
        Public Value10 As String
        Public Value11 As String
        Public Value12 As String
        Public Value13 As String
        Public Value14 As String
        Public Value15 As String
        Public Value16 As String
        Public RegDate As Date
        Public InDate As Date
        Public OutDate As Date
        Public VisitStatus As Integer
    End Class

End Namespace
