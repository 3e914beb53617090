<%@ WebService Language="VB" CodeBehind="CyravanLocalWS.asmx.vb" Class="DraraTor.CyravanLocalWS" %>
