<%@ Application Language="C#" %>
<script runat="server">
    // The older pages read Session("userid") / Session("compid"); the login (011 LoginUser) keeps them in the
    // forms ticket and apuserstatus, so each page request of a logged-in user hands them to the session.
    void Application_PostAcquireRequestState(object sender, EventArgs e)
    {
        HttpContext ctx = HttpContext.Current;
        if (ctx.Session != null && ctx.Request.IsAuthenticated)
        {
            ctx.Session["userid"] = Belneren.Web.Business.LoginUser.Userid;
            ctx.Session["compid"] = Belneren.Web.Business.LoginUser.Compid;
        }
    }
</script>
