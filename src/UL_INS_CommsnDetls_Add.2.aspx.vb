Partial Public Class UL_INS_CommsnDetls_Add
    Inherits System.Web.UI.Page

End Class
