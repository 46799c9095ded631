Imports DAL

Namespace BLL.Base

    ''' <summary>
    ''' Reads the GradeBase table of DataFile; CustomerVendor.getInfos uses it to put a class name
    ''' on each unit.
    ''' </summary>
    Public Class GradeBase

        ''' <summary>
        ''' The classes of one kind, in code order.
        ''' </summary>
        Public Function getInfoCollection(ByVal type As Model.Constant.GradeBaseType) As Model.Base.GradeBase.InfoCollection
            Dim coll As New Model.Base.GradeBase.InfoCollection
            ' Select matches iType against the enum's integer value and sorts by cCode; a kind
            ' with no rows gives an empty collection.
            For Each r As DataRow In DataFile.Table("GradeBase").Select("iType=" & CInt(type), "cCode")
                coll.Add(New Model.Base.GradeBase.Info With {.A01_cCode = r("cCode"), .A02_cName = r("cName")})
            Next
            Return coll
        End Function

    End Class

End Namespace
