<%@ WebHandler Language="VB" Class="BloodLookup" %>
