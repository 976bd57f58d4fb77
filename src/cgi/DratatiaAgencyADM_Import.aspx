<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.DratatiaAgencyADM_Import" %>
