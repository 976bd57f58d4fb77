<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.MSD_Delete" %>
