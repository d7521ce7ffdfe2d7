<%@ Page Language="vb" AutoEventWireup="false" Codebehind="default.aspx.vb" Inherits="oisengine._default"%>
<%@ Register Namespace="Belneren.Web.Control" Assembly="Belneren.Web" TagPrefix="OWC" %>
<html>
<head>
    <title></title>
    <LINK rel="stylesheet" type="text/css" href="belneren.css">
    <script language="JavaScript" src="page.js"></script>
    <script language="JavaScript">
		
<!--
function login()
{
	window.location.href="default.aspx";	
}

function logout()
{
	window.location.href="default.aspx";	
}
-->

	

    </script>
</head>

<OWC:LOGIN id=Login runat="server" m_logopage="logo.jpg" m_modulefile="head.xml"
	m_modulepattern="printController_print" m_printlink="print.aspx" m_backcolor="193,114,176"
	m_codebase="Belneren.Web" m_codetype="printCode" m_templatepage="default.aspx" m_pagelink="print.aspx">
									&nbsp;&nbsp; 
    </OWC:LOGIN>
</html>
<%if not me.IsPostBack then %>
<OWC:ImportModule id="ImportModule" runat="server"></OWC:ImportModule>
<OWC:NavBarTree ID="_treeNavbar" runat="server" 
m_level="2" m_url="default.aspx" m_treefile="menu" m_enable="true" m_elementchangeposition="true" m_resizeable="true" m_backcolor="236,240,226" m_treelen="150" m_height="32" m_moduleurl="navright.aspx" m_hide="true"></OWC:NavBarTree><OWC:GRAPHLINE id=Graphline1 runat="server" m_height="1"></OWC:GRAPHLINE>
<%end if %>
<body bgcolor="#ece4d6" scroll="yes" style="FONT: 9pt Tahoma" leftmargin="0" topmargin="0" marginwidth="0" marginheight="0">
<%if not me.IsPostBack then %>
<OWC:WORKPAD id="workbody" runat="server" m_interface="1"></OWC:WORKPAD>
<OWC:SCRIPTSCHEDULE id="TestSchedule" runat="server"></OWC:SCRIPTSCHEDULE>
<OWC:SCRIPT id=Script1 runat="server">
<script language="javascript">
window.resizeTo(screen.availwidth*0.7,screen.availHeight*0.7)
 workbody.style.height =document.body.clientHeight-_treeNavbar.all.tagNavbarTree.offsetHeight-Graphline1.lineSize
window.moveTo(screen.width/2-workbody.offsetWidth/2,screen.height/2-workbody.offsetHeight/2)
</script></OWC:SCRIPT>
<%end if %>
