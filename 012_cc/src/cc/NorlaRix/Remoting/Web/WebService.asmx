<%@ WebService Language="VB" CodeBehind="WebService.asmx.vb" Class="cc.NorlaRix.Remoting.Web.WebService" %>
