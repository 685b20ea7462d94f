<%@ WebService Language="VB" Class="LicenseService.NorlaRixLicenser" %>
