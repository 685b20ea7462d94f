<%@ WebService Language="VB" Class="BackupService.NorlaRixJALMETOBackup" %>
