Imports IXVEVIKBack

Namespace ACM00100Common

    ''' <summary>
    ''' Row type of the two pick-lists of ACM00100CLS; it carries only CCODE and CNAME.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace ACM00100Back

    ''' <summary>The access-card setup of property CPROPERTY_ID; CUSER_ID and CLANG_ID are the pick-lists' filters.</summary>
    Public Class ACM00100DTO
        ''' <summary>
        ''' With CPROPERTY_ID this is the key of ACCESS_CARD_SETUP. SELECT_RECORD and the UPDATE
        ''' both match on this pair, so a save never changes it.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' NCARD_PRICE and CPAYMENT_TYPE are the only columns the UPDATE rewrites.
        ''' </summary>
        Public Property NCARD_PRICE As Decimal
        Public Property CPAYMENT_TYPE As String
        ''' <summary>
        ''' CUSER_ID and CLANG_ID are not columns of ACCESS_CARD_SETUP, and SELECT_RECORD returns
        ''' neither. getCmbPaymentType reads CLANG_ID. GetCmbProperty passes the whole object,
        ''' CUSER_ID included, to its query.
        ''' </summary>
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
    End Class

    ''' <summary>An access area of a property.</summary>
    Public Class ACM00102DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' CAREA_ID is the third key column: area rows are matched on company, property and
        ''' CAREA_ID together, and the UPDATE cannot change any of them.
        ''' </summary>
        Public Property CAREA_ID As String
        Public Property CAREA_NAME As String
        ''' <summary>
        ''' The UPDATE rewrites LACTIVE together with CAREA_NAME.
        ''' </summary>
        Public Property LACTIVE As Boolean
    End Class

    ''' <summary>A door of a property and the access area it opens.</summary>
    Public Class ACM00103DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' CDOOR_ID is a key column with company and property, so the UPDATE cannot change it.
        ''' </summary>
        Public Property CDOOR_ID As String
        Public Property CDOOR_NAME As String
        ''' <summary>
        ''' CAREA_ID is not part of the door's key, so an update can move a door to another area.
        ''' </summary>
        Public Property CAREA_ID As String
    End Class

    ''' <summary>A time zone (hours of access, HH:mm) of a property.</summary>
    Public Class ACM00104DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' CTIME_ZONE_ID is a key column with company and property, so the UPDATE cannot change it.
        ''' </summary>
        Public Property CTIME_ZONE_ID As String
        Public Property CTIME_ZONE_NAME As String
        ''' <summary>
        ''' The times are kept as text: the SQL here stores CSTART_TIME and CEND_TIME as given and
        ''' compares neither.
        ''' </summary>
        Public Property CSTART_TIME As String
        Public Property CEND_TIME As String
    End Class

    ''' <summary>
    ''' Reads and saves the setup row of one company and property, and supplies its two pick-lists.
    ''' </summary>
    Public Class ACM00100CLS

        ''' <summary>
        ''' R_GetRecord and R_Save share this query, so both read the same row and columns. Its @
        ''' parameter names match the DTO's property names.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, NCARD_PRICE, CPAYMENT_TYPE FROM ACCESS_CARD_SETUP " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID"

        ''' <summary>
        ''' Looks up the setup row whose company and property match poEntity. No other field of
        ''' poEntity takes part in the lookup.
        ''' </summary>
        Public Function R_GetRecord(poEntity As ACM00100DTO) As ACM00100DTO
            Return DbHelper.GetRecord(Of ACM00100DTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' Hands DbHelper.SaveRecord the key SELECT, an INSERT of all four columns and an UPDATE of
        ''' the two non-key ones. poCRUDMode is passed through with them.
        ''' </summary>
        Public Function R_Save(poEntity As ACM00100DTO, poCRUDMode As eCRUDMode) As ACM00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO ACCESS_CARD_SETUP (CCOMPANY_ID, CPROPERTY_ID, NCARD_PRICE, CPAYMENT_TYPE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @NCARD_PRICE, @CPAYMENT_TYPE)",
                "UPDATE ACCESS_CARD_SETUP SET NCARD_PRICE = @NCARD_PRICE, CPAYMENT_TYPE = @CPAYMENT_TYPE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID")
        End Function

        ''' <summary>The company's properties the user may see.</summary>
        Public Function GetCmbProperty(poEntity As ACM00100DTO) As List(Of ACM00100Common.ComboBoxDTO)
            ' The shared USER_PROPERTY_LIST query receives the whole DTO as its parameter object.
            Return DbHelper.Query(Of ACM00100Common.ComboBoxDTO)(DbHelper.USER_PROPERTY_LIST, poEntity)
        End Function

        Public Function getCmbPaymentType(poEntity As ACM00100DTO) As List(Of ACM00100Common.ComboBoxDTO)
            ' Reads the code class "PAYMENT_TYPE" in the language poEntity.CLANG_ID. No other
            ' field of poEntity is read.
            Return DbHelper.CodeList(Of ACM00100Common.ComboBoxDTO)("PAYMENT_TYPE", poEntity.CLANG_ID)
        End Function

    End Class

    ''' <summary>
    ''' Same read-and-save pattern as ACM00100CLS, applied to ACCESS_AREA rows keyed down to the
    ''' area.
    ''' </summary>
    Public Class ACM00102CLS

        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CAREA_ID, CAREA_NAME, LACTIVE FROM ACCESS_AREA " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CAREA_ID = @CAREA_ID"

        Public Function R_GetRecord(poEntity As ACM00102DTO) As ACM00102DTO
            Return DbHelper.GetRecord(Of ACM00102DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As ACM00102DTO, poCRUDMode As eCRUDMode) As ACM00102DTO
            ' The INSERT needs all five columns. The UPDATE changes only the name and LACTIVE.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO ACCESS_AREA (CCOMPANY_ID, CPROPERTY_ID, CAREA_ID, CAREA_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CAREA_ID, @CAREA_NAME, @LACTIVE)",
                "UPDATE ACCESS_AREA SET CAREA_NAME = @CAREA_NAME, LACTIVE = @LACTIVE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CAREA_ID = @CAREA_ID")
        End Function

    End Class

    ''' <summary>
    ''' Same read-and-save pattern, applied to ACCESS_DOOR rows keyed down to the door.
    ''' </summary>
    Public Class ACM00103CLS

        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CDOOR_ID, CDOOR_NAME, CAREA_ID FROM ACCESS_DOOR " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CDOOR_ID = @CDOOR_ID"

        Public Function R_GetRecord(poEntity As ACM00103DTO) As ACM00103DTO
            Return DbHelper.GetRecord(Of ACM00103DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As ACM00103DTO, poCRUDMode As eCRUDMode) As ACM00103DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO ACCESS_DOOR (CCOMPANY_ID, CPROPERTY_ID, CDOOR_ID, CDOOR_NAME, CAREA_ID) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CDOOR_ID, @CDOOR_NAME, @CAREA_ID)",
                "UPDATE ACCESS_DOOR SET CDOOR_NAME = @CDOOR_NAME, CAREA_ID = @CAREA_ID WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CDOOR_ID = @CDOOR_ID")
        End Function

    End Class

    ''' <summary>
    ''' Same read-and-save pattern, applied to ACCESS_TIME_ZONE rows keyed down to the time zone.
    ''' </summary>
    Public Class ACM00104CLS

        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CTIME_ZONE_ID, CTIME_ZONE_NAME, CSTART_TIME, CEND_TIME FROM ACCESS_TIME_ZONE " &
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTIME_ZONE_ID = @CTIME_ZONE_ID"

        Public Function R_GetRecord(poEntity As ACM00104DTO) As ACM00104DTO
            Return DbHelper.GetRecord(Of ACM00104DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As ACM00104DTO, poCRUDMode As eCRUDMode) As ACM00104DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO ACCESS_TIME_ZONE (CCOMPANY_ID, CPROPERTY_ID, CTIME_ZONE_ID, CTIME_ZONE_NAME, CSTART_TIME, CEND_TIME) " &
                "VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CTIME_ZONE_ID, @CTIME_ZONE_NAME, @CSTART_TIME, @CEND_TIME)",
                "UPDATE ACCESS_TIME_ZONE SET CTIME_ZONE_NAME = @CTIME_ZONE_NAME, CSTART_TIME = @CSTART_TIME, CEND_TIME = @CEND_TIME " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTIME_ZONE_ID = @CTIME_ZONE_ID")
        End Function

    End Class

End Namespace
