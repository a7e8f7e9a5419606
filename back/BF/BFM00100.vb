Imports IXVEVIKBack

Namespace BFM00100Common

    ''' <summary>A pick-list row: a property or a payment gateway.</summary>
    Public Class BFM00100CommonDTO
        ''' <summary>
        ''' GetCmbPaymentGateway and GetCmbProperty both return their combo rows in this one
        ''' code-and-name shape.
        ''' </summary>
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace BFM00100Back

    ''' <summary>The booking parameters of property CPROPERTY_ID.</summary>
    Public Class BFM00100DTO
        ''' <summary>
        ''' No BF_PARAMETER statement in this class reads or writes CCOMPANY_ID or CUSER_ID. They
        ''' only travel with the entity, for example into GetCmbProperty's COMPANY_PROPERTY_LIST
        ''' query.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CPAYMENT_GATEWAY As String
        ''' <summary>
        ''' Other code also reads these settings one column at a time. The three Scalar functions
        ''' below read NLAST_BOOK_TIME_TERRITORY, NMAX_CHOOSE_SLOT_TIME and
        ''' NMAX_BOOKING_EACH_TENANT. BFM00303CLS.defaultValueFreeFacility copies
        ''' NMAX_CHOOSE_SLOT_TIME into a new free venue, and BFM00300CLS.getDefaultVATPercentage
        ''' reads NVAT_PERCENTAGE.
        ''' </summary>
        Public Property NLAST_BOOK_TIME_TERRITORY As Integer
        Public Property NMAX_CHOOSE_SLOT_TIME As Integer
        Public Property NMAX_BOOKING_EACH_TENANT As Integer
        Public Property NVAT_PERCENTAGE As Decimal
    End Class

    Public Class BFM00100CLS

        ''' <summary>
        ''' The property id alone keys BF_PARAMETER, both here and in R_Save's UPDATE, so each
        ''' property has one set of booking parameters. R_GetRecord runs this text as its query, and
        ''' R_Save also hands it to SaveRecord.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT CPROPERTY_ID, CPAYMENT_GATEWAY, NLAST_BOOK_TIME_TERRITORY, NMAX_CHOOSE_SLOT_TIME, NMAX_BOOKING_EACH_TENANT, NVAT_PERCENTAGE " &
            "FROM BF_PARAMETER WHERE CPROPERTY_ID = @CPROPERTY_ID"

        Public Function R_GetRecord(poEntity As BFM00100DTO) As BFM00100DTO
            Return DbHelper.GetRecord(Of BFM00100DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' CPROPERTY_ID is only in the UPDATE's WHERE and never in its SET. Saving with a changed
        ''' property id therefore targets that other property's row; it does not move this one.
        ''' </summary>
        Public Function R_Save(poEntity As BFM00100DTO, poCRUDMode As eCRUDMode) As BFM00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO BF_PARAMETER (CPROPERTY_ID, CPAYMENT_GATEWAY, NLAST_BOOK_TIME_TERRITORY, NMAX_CHOOSE_SLOT_TIME, NMAX_BOOKING_EACH_TENANT, NVAT_PERCENTAGE) " &
                "VALUES (@CPROPERTY_ID, @CPAYMENT_GATEWAY, @NLAST_BOOK_TIME_TERRITORY, @NMAX_CHOOSE_SLOT_TIME, @NMAX_BOOKING_EACH_TENANT, @NVAT_PERCENTAGE)",
                "UPDATE BF_PARAMETER SET CPAYMENT_GATEWAY = @CPAYMENT_GATEWAY, NLAST_BOOK_TIME_TERRITORY = @NLAST_BOOK_TIME_TERRITORY, " &
                "NMAX_CHOOSE_SLOT_TIME = @NMAX_CHOOSE_SLOT_TIME, NMAX_BOOKING_EACH_TENANT = @NMAX_BOOKING_EACH_TENANT, NVAT_PERCENTAGE = @NVAT_PERCENTAGE " &
                "WHERE CPROPERTY_ID = @CPROPERTY_ID")
        End Function

        ''' <summary>The property's stored last-book-time territory; 0 while it has no parameters.</summary>
        Public Function getDefaultLastBookTimeTerritory(pcPropertyId As String) As Integer
            ' The anonymous object supplies the single @CPROPERTY_ID parameter, and the column is
            ' aliased VALUE for Scalar. The two check functions below follow the same pattern with
            ' a different column.
            Return Scalar(Of Integer)("SELECT NLAST_BOOK_TIME_TERRITORY AS VALUE FROM BF_PARAMETER WHERE CPROPERTY_ID = @CPROPERTY_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>The most slots one booking of the property may take; 0 while it has no parameters.</summary>
        Public Function checkMaxChooseSlotTime(pcPropertyId As String) As Integer
            Return Scalar(Of Integer)("SELECT NMAX_CHOOSE_SLOT_TIME AS VALUE FROM BF_PARAMETER WHERE CPROPERTY_ID = @CPROPERTY_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>The most bookings one tenant of the property may hold; 0 while it has no parameters.</summary>
        Public Function checkMaxBookingEachTenant(pcPropertyId As String) As Integer
            Return Scalar(Of Integer)("SELECT NMAX_BOOKING_EACH_TENANT AS VALUE FROM BF_PARAMETER WHERE CPROPERTY_ID = @CPROPERTY_ID", New With {.CPROPERTY_ID = pcPropertyId})
        End Function

        Public Function GetCmbPaymentGateway(pcLangId As String) As List(Of BFM00100Common.BFM00100CommonDTO)
            ' Returns the codes of class BF_PAYMENT_GATEWAY in language pcLangId. BFM00400
            ' configures each property's gateways by the same code class.
            Return DbHelper.CodeList(Of BFM00100Common.BFM00100CommonDTO)("BF_PAYMENT_GATEWAY", pcLangId)
        End Function

        Public Function GetCmbProperty(poEntity As BFM00100DTO) As List(Of BFM00100Common.BFM00100CommonDTO)
            ' BFM00300CLS and BFM00400CLS run the same shared COMPANY_PROPERTY_LIST text; the
            ' parameters it needs come from poEntity.
            Return DbHelper.Query(Of BFM00100Common.BFM00100CommonDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

    End Class

End Namespace
