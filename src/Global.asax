<%@ Application Inherits="MaxMinFrontEndNornenia.Global" %>
