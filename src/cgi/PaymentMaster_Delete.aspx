<%@ Page Language="C#" AutoEventWireup="false" Inherits="BizCardWEB.PaymentMaster_Delete" %>
