<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01.aspx.vb" Inherits="Belneren.Web.Gen.gen01" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Frameset//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-frameset.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>程式設計器</title>
</head>
<frameset rows="32,*" border="0">
    <frame name="head" id="head" src="gen01top.aspx" scrolling="no" noresize="noresize" />
    <frameset cols="280,*">
        <frame name="left" id="left" src="gen01g.aspx" />
        <frame name="right" id="right" src="gen01process.aspx?npg=newload" />
    </frameset>
</frameset>
</html>
