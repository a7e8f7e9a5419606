Imports IXVEVIKBack
Imports PAM00100Back

Namespace PAR00100Common

    ''' <summary>
    ''' Adds nothing to PAM00100Common.ComboboxDTO; it is the row type of the property pick-list.
    ''' </summary>
    Public Class ComboboxDTO
        Inherits PAM00100Common.ComboboxDTO
    End Class

    ''' <summary>A line of the parking report: the vehicles of one type registered in the period and their fees.</summary>
    Public Class PAR00100CommonDTO
        Public Property CVEHICLE_TYPE As String
        Public Property CVEHICLE_TYPE_NAME As String
        ''' <summary>
        ''' These two properties are filled from the COUNT(*) and SUM aliases in getReport, so their
        ''' names must match those aliases.
        ''' </summary>
        Public Property NNO_OF_VEHICLE As Integer
        Public Property NTOTAL_PARKING_FEE As Decimal
    End Class

End Namespace

Namespace PAR00100Back

    ''' <summary>The parameters of the parking report: a property and a period (yyyyMM).</summary>
    Public Class PAR00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        ''' <summary>
        ''' It is compared by equality with PA_PARKING.CPERIOD, so it must have the stored yyyyMM
        ''' form exactly.
        ''' </summary>
        Public Property CPERIOD As String
    End Class

    Public Class PAR00100CLS

        Public Function GetCmbProperty(poParam As PAR00100DTO) As List(Of PAR00100Common.ComboboxDTO)
            Return DbHelper.Query(Of PAR00100Common.ComboboxDTO)(DbHelper.USER_PROPERTY_LIST, poParam)
        End Function

        Public Function getReport(poParam As PAR00100DTO) As List(Of PAR00100Common.PAR00100CommonDTO)
            ' Returns one row per vehicle type. Free registrations are stored with fee 0, so they
            ' raise the count but not the total: fees 150, 150 and 0 give NNO_OF_VEHICLE 3 and
            ' NTOTAL_PARKING_FEE 300. The LEFT JOIN keeps a type that has no PA_VEHICLE_TYPE row,
            ' with no name.
            Return DbHelper.Query(Of PAR00100Common.PAR00100CommonDTO)(
                "SELECT X.CVEHICLE_TYPE, V.CVEHICLE_TYPE_NAME, COUNT(*) AS NNO_OF_VEHICLE, SUM(X.NPARKING_FEE) AS NTOTAL_PARKING_FEE FROM PA_PARKING X " &
                "LEFT JOIN PA_VEHICLE_TYPE V ON V.CCOMPANY_ID = X.CCOMPANY_ID AND V.CPROPERTY_ID = X.CPROPERTY_ID AND V.CVEHICLE_TYPE = X.CVEHICLE_TYPE " &
                "WHERE X.CPROPERTY_ID = @CPROPERTY_ID AND X.CPERIOD = @CPERIOD GROUP BY X.CVEHICLE_TYPE ORDER BY X.CVEHICLE_TYPE", poParam)
        End Function

    End Class

End Namespace
