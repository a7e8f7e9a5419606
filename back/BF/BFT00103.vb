Imports IXVEVIKBack

Namespace BFT00100Back

    ''' <summary>
    ''' A booking (CPROPERTY_ID, CBOOKING_NO) of booking entry: the venue from CBOOKING_START_TIME to CBOOKING_END_TIME of
    ''' CBOOKING_DATE, its fee (CFEE_TYPE a code of class BF_FEE_TYPE), VAT and payment (CPAYMENT_TYPE a code of class
    ''' BF_PAYMENT_METHOD); also the inputs of its lists and the property's payment-gateway configuration.
    ''' </summary>
    Public Class BFT00103DTO
        Inherits BFBookingRow
        Public Property CLANG_ID As String
        Public Property CPROGRAM_ID As String
        Public Property CSELECTED_TIME As String
        Public Property CPAYMENT_GATEWAY As String
        Public Property CMERCHANT_ID As String
        Public Property NVA_EXPIRED_TIME As Integer
    End Class

    Public Class BFT00103CLS

        Public Function R_GetRecord(poEntity As BFT00103DTO) As BFT00103DTO
            Return DbHelper.GetRecord(Of BFT00103DTO)(BOOKING_BY_NO, poEntity)
        End Function

        ''' <summary>Adds a new, unpaid booking of a free time, or edits a booking's tenant, fee and payment type.</summary>
        Public Function R_Save(poEntity As BFT00103DTO, poCRUDMode As eCRUDMode) As BFT00103DTO
            If poCRUDMode = eCRUDMode.AddMode Then CheckVenueFree(poEntity)
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, BOOKING_BY_NO,
                "INSERT INTO BF_BOOKING (CPROPERTY_ID, CBOOKING_NO, CFACILITY_CODE, CVENUE_CODE, CTENANT_ID, CBOOKING_DATE, CBOOKING_START_TIME, " &
                "CBOOKING_END_TIME, CSTATUS, CFEE_TYPE, NBOOKING_FEE, NVAT_AMOUNT, NTOTAL_AMOUNT, CPAYMENT_TYPE, LPAID) VALUES (@CPROPERTY_ID, @CBOOKING_NO, " &
                "@CFACILITY_CODE, @CVENUE_CODE, @CTENANT_ID, @CBOOKING_DATE, @CBOOKING_START_TIME, @CBOOKING_END_TIME, 'NEW', @CFEE_TYPE, @NBOOKING_FEE, " &
                "@NVAT_AMOUNT, @NTOTAL_AMOUNT, @CPAYMENT_TYPE, 0)",
                "UPDATE BF_BOOKING SET CTENANT_ID = @CTENANT_ID, CFEE_TYPE = @CFEE_TYPE, NBOOKING_FEE = @NBOOKING_FEE, NVAT_AMOUNT = @NVAT_AMOUNT, " &
                "NTOTAL_AMOUNT = @NTOTAL_AMOUNT, CPAYMENT_TYPE = @CPAYMENT_TYPE WHERE " & BOOKING_KEY)
        End Function

        Public Sub R_Delete(poEntity As BFT00103DTO)
            DbHelper.Execute("DELETE FROM BF_BOOKING WHERE " & BOOKING_KEY, poEntity)
        End Sub

        Public Function getDefaultBookingNo(poEntity As BFT00103DTO) As String
            Return NextNumber("BF_BOOKING", "CBOOKING_NO", "BK", poEntity)
        End Function

        ''' <summary>
        ''' The fee of the booking: the facility's fee of type CFEE_TYPE for each venue slot it takes (none for a free venue),
        ''' the VAT on it at the property's percentage (BF_PARAMETER), and their total.
        ''' </summary>
        Public Function getDefaultFeeVATAmount(poEntity As BFT00103DTO) As BFT00103DTO
            Dim loAmount = DbHelper.GetRecord(Of BFT00103DTO)(
                "SELECT NBOOKING_FEE, ROUND(NBOOKING_FEE * NVAT / 100.0, 2) AS NVAT_AMOUNT, NBOOKING_FEE + ROUND(NBOOKING_FEE * NVAT / 100.0, 2) AS NTOTAL_AMOUNT " &
                "FROM (SELECT CASE WHEN V.LFREE_FACILITY = 1 THEN 0 ELSE IFNULL(F.NFEE_AMOUNT, 0) * (SELECT COUNT(*) FROM BF_VENUE_SLOT S " &
                "WHERE S.CPROPERTY_ID = V.CPROPERTY_ID AND S.CFACILITY_CODE = V.CFACILITY_CODE AND S.CVENUE_CODE = V.CVENUE_CODE " &
                "AND S.CSTART_TIME >= @CBOOKING_START_TIME AND S.CSTART_TIME < @CBOOKING_END_TIME) END AS NBOOKING_FEE, " &
                "IFNULL((SELECT NVAT_PERCENTAGE FROM BF_PARAMETER WHERE CPROPERTY_ID = V.CPROPERTY_ID), 0) AS NVAT FROM BF_VENUE V " &
                "LEFT JOIN BF_BOOKING_FEE F ON F.CPROPERTY_ID = V.CPROPERTY_ID AND F.CFACILITY_CODE = V.CFACILITY_CODE AND F.CFEE_TYPE = @CFEE_TYPE " &
                "WHERE V.CPROPERTY_ID = @CPROPERTY_ID AND V.CFACILITY_CODE = @CFACILITY_CODE AND V.CVENUE_CODE = @CVENUE_CODE)", poEntity)
            poEntity.NBOOKING_FEE = loAmount.NBOOKING_FEE
            poEntity.NVAT_AMOUNT = loAmount.NVAT_AMOUNT
            poEntity.NTOTAL_AMOUNT = loAmount.NTOTAL_AMOUNT
            Return poEntity
        End Function

        Public Sub doCancelBookingProcess(poEntity As BFT00103DTO)
            CancelBooking(poEntity)
        End Sub

        ''' <summary>Records the payment (CPAYMENT_TYPE) of a new booking, which opens it.</summary>
        Public Sub doConfirmPaymentProcess(poEntity As BFT00103DTO)
            ChangeStatus("BF_BOOKING", BOOKING_KEY, "CSTATUS = 'OPEN', LPAID = 1, CPAYMENT_TYPE = IFNULL(@CPAYMENT_TYPE, CPAYMENT_TYPE)", "'NEW'",
                         "Only a new booking can be paid.", poEntity)
        End Sub

        ''' <summary>Moves a new or open booking to CBOOKING_DATE, CBOOKING_START_TIME to CBOOKING_END_TIME, when that time of its stored venue is free.</summary>
        Public Sub doRescheduleBookingProcess(poEntity As BFT00103DTO)
            Dim loStored = R_GetRecord(poEntity)
            poEntity.CFACILITY_CODE = loStored.CFACILITY_CODE : poEntity.CVENUE_CODE = loStored.CVENUE_CODE
            CheckVenueFree(poEntity)
            ChangeStatus("BF_BOOKING", BOOKING_KEY, "CBOOKING_DATE = @CBOOKING_DATE, CBOOKING_START_TIME = @CBOOKING_START_TIME, " &
                         "CBOOKING_END_TIME = @CBOOKING_END_TIME", "'NEW', 'OPEN'", "Only a new or open booking can be rescheduled.", poEntity)
        End Sub

        ''' <summary>The configuration of the payment gateway the property's booking parameters name, while it is active.</summary>
        Public Function GetPropertyConfigJokul(pcPropertyId As String) As BFT00103DTO
            Return DbHelper.GetRecord(Of BFT00103DTO)(
                "SELECT G.CPROPERTY_ID, G.CPAYMENT_GATEWAY, G.CMERCHANT_ID, G.NVA_EXPIRED_TIME FROM BF_PAYMENT_GATEWAY_CONFIG G " &
                "JOIN BF_PARAMETER P ON P.CPROPERTY_ID = G.CPROPERTY_ID AND P.CPAYMENT_GATEWAY = G.CPAYMENT_GATEWAY " &
                "WHERE G.CPROPERTY_ID = @CPROPERTY_ID AND G.LACTIVE = 1", New BFT00103DTO With {.CPROPERTY_ID = pcPropertyId})
        End Function

        ''' <summary>The venue's slots on CBOOKING_DATE whose start times CSELECTED_TIME lists (comma-separated), each free or not.</summary>
        Public Function getBookFacilityDetailList(poEntity As BFT00103DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(
                DAY_SLOTS & "AND instr(',' || @CSELECTED_TIME || ',', ',' || S.CSTART_TIME || ',') > 0 ORDER BY S.CSTART_TIME", poEntity)
        End Function

        Public Function getPaymentTypeList(pcLangId As String) As List(Of BFT00100Common.ComboBoxDTO)
            Return DbHelper.CodeList(Of BFT00100Common.ComboBoxDTO)("BF_PAYMENT_METHOD", pcLangId)
        End Function

        Public Function getTenantList(poEntity As BFT00103DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(
                "SELECT CTENANT_ID, CTENANT_NAME FROM TENANT WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CTENANT_ID", poEntity)
        End Function

        ''' <summary>The venue's slots on CBOOKING_DATE, free or held by a booking other than CBOOKING_NO.</summary>
        Public Function getCurrentTimeList(poEntity As BFT00103DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(DAY_SLOTS & "ORDER BY S.CSTART_TIME", poEntity)
        End Function

    End Class

End Namespace
