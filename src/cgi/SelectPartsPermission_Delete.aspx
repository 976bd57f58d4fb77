<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.SelectPartsPermission_Delete" %>
