<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.KyotenMasterMY_Search" %>
