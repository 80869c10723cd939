Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    '''<summary>
    '''C15TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C15TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C14TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C14TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C27TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C27TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C26TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C26TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C25TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C25TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C24TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C24TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C23TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C23TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C22TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C22TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C21TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C21TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C44TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C44TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C43TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C43TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C42TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C42TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C41TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C41TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C37TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C37TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C36TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C36TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C35TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C35TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C53TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C53TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C52TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C52TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C51TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C51TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C47TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C47TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C46TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C46TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C45TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C45TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C57TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C57TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C56TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C56TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C55TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C55TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C54TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C54TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C55TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C55TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C54TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C54TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C53TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C53TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C52TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C52TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C51TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C51TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C47TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C47TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C46TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C46TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C45TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C45TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C44TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C44TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C43TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C43TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C42TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C42TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C41TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C41TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C37TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C37TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C36TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C36TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C35TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C35TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C34TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C34TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C33TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C33TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C32TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C32TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C21TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C21TotalEntries As Global.System.Web.UI.WebControls.LinkButton

End Class
