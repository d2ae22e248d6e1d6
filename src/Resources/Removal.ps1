# Removes the follow-me printer, both as P2150FollowU and as a connection to its share on the print server.
Get-Printer | Where-Object Name -Like '*P2150FollowU' | Remove-Printer
