<%@ WebService Language="VB" Class="LicenseService.Exchanger" %>
