<%@ Control Inherits="footer" AutoEventWireup="false" %>

