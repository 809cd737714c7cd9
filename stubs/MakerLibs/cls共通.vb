' Stand-in for the maker's common helper classes (cls共通): the date settings holder and the JAN helper.
Namespace cls共通

    ''' <summary>Holds the week start day, the business year start and the closing day.</summary>
    Public Class mCls日付管理
        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
    End Class

    ''' <summary>The program only creates it.</summary>
    Public Class mClsＪＡＮ管理
    End Class

End Namespace
