<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.Edit_ChangeSyainList" %>
