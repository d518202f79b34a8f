/*
 * Sends each visitor to the archive bill page, passing on the incoming billtype and billnumber
 * query values and adding a year taken from the application settings.
 */
using System;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace ArchiveRedirect
{
    public class _Default : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;

        protected void Page_Load(object sender, EventArgs e)
        {
            // If the archiveYear key is absent, AppSettings returns null and ToString throws.
            string archiveYear = System.Configuration.ConfigurationManager.AppSettings["archiveYear"].ToString();
            // A missing query value joins the URL as empty text.
            Response.Redirect("http://www.statehouse.example/Archives/measure_indiv_Archives.aspx?billtype=" + Request.QueryString["billtype"] + "&billnumber=" + Request.QueryString["billnumber"] + "&year=" + archiveYear);
        }
    }
}
