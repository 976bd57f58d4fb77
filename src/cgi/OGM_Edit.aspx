<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.OGM_Edit" %>
