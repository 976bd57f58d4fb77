<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Import_ErrorData" %>
