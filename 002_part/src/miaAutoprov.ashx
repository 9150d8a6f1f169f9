<%@ WebHandler Class="_dev_miaAutoprovHandler" %>
