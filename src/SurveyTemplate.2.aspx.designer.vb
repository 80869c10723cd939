Partial Public Class SurveyTemplate
    Inherits System.Web.UI.Page

End Class
