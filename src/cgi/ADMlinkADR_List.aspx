<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.ADMlinkADR_List" %>
