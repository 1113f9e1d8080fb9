<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="PharmacyStoreAjaxRequest.aspx.vb" Inherits="PharmacyStore_PharmacyStoreAjaxRequest" %>
