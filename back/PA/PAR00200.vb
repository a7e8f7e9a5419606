Imports IXVEVIKBack
Imports PAM00100Back
Imports PAT00100Back

Namespace PAR00200Common

    ''' <summary>
    ''' Same shape as PAM00100Common.ComboboxDTO; both the property list and the vehicle-type list
    ''' return it.
    ''' </summary>
    Public Class ComboboxDTO
        Inherits PAM00100Common.ComboboxDTO
    End Class

    ''' <summary>A line of the report: one registered vehicle.</summary>
    Public Class PAR00200CommonDTO
        Inherits PAT00100Common.PAT00100CommonDTO
    End Class

End Namespace

Namespace PAR00200Back

    ''' <summary>The parameters of the report: a property, a vehicle type and a period (yyyyMM).</summary>
    Public Class PAR00200DTO
        Inherits PAR00100Back.PAR00100DTO
        ''' <summary>
        ''' getReport matches this exactly, so one type is reported at a time.
        ''' </summary>
        Public Property CVEHICLE_TYPE As String
    End Class

    Public Class PAR00200CLS

        Public Function GetCmbProperty(poParam As PAR00200DTO) As List(Of PAR00200Common.ComboboxDTO)
            Return DbHelper.Query(Of PAR00200Common.ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        Public Function getCmbVehicleType(poParam As PAR00200DTO) As List(Of PAR00200Common.ComboboxDTO)
            Return DbHelper.Query(Of PAR00200Common.ComboboxDTO)(PAM00100CLS.VEHICLE_TYPE_LIST, poParam)
        End Function

        Public Function getReport(poParam As PAR00200DTO) As List(Of PAR00200Common.PAR00200CommonDTO)
            ' PARKING_ROWS ends in a space with no WHERE, so this clause follows it directly. The
            ' result is one row per registration with the joined names, ordered by unit and then
            ' parking id.
            Return DbHelper.Query(Of PAR00200Common.PAR00200CommonDTO)(PAT00100CLS.PARKING_ROWS &
                "WHERE X.CPROPERTY_ID = @CPROPERTY_ID AND X.CVEHICLE_TYPE = @CVEHICLE_TYPE AND X.CPERIOD = @CPERIOD ORDER BY X.CUNIT_ID, X.CPARKING_ID", poParam)
        End Function

    End Class

End Namespace
