Partial Public Class TimeCalendar
    Inherits System.Web.UI.Page

    '''<summary>
    '''C17TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C17TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C16TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C16TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C15TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C15TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C14TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C14TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C56TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C56TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C57TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C57TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''MonthLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MonthLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''C11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C11 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C62 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C62 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C61 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C61 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C61TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C61TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C61TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C61TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C62TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C62TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C62TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C62TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C63 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C63 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C64 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C64 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C65 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C65 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C66 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C66 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C67 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C67 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C67TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C67TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C66TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C66TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C65TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C65TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C64TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C64TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C63TotalHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C63TotalHours As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C67TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C67TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C66TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C66TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C65TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C65TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C64TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C64TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C63TotalEntries control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C63TotalEntries As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''C12Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C12Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C15Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C15Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C13Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C13Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C11Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C11Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C14Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C14Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C21Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C21Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C22Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C22Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C17Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C17Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C16Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C16Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C24Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C24Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C25Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C25Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C27Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C27Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C23Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C23Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C26Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C26Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C41Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C41Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C36Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C36Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C34Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C34Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C35Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C35Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C37Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C37Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C33Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C33Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C32Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C32Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C31Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C31Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C43Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C43Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C42Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C42Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C56Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C56Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C65Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C65Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C53Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C53Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C52Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C52Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C54Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C54Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C57Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C57Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C61Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C61Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C66Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C66Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C44Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C44Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C55Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C55Panel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''C47Panel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents C47Panel As Global.System.Web.UI.WebControls.Panel
End Class
