# Installs the follow-me printer as P2150FollowU, on its driver eSf6u.inf and a port to its share on the print
# server, which it reaches with the user's network credentials, and makes it the default printer.
param([string]$Username, [string]$Password)
$share = '\\print.site.example\P2150FollowU'
net use $share $Password /user:"SOC\$Username" | Out-Null
pnputil /add-driver "$PSScriptRoot\eSf6u.inf" /install | Out-Null
Add-PrinterDriver -Name 'P2150FollowU'
Add-PrinterPort -Name $share
Add-Printer -Name 'P2150FollowU' -DriverName 'P2150FollowU' -PortName $share
Get-CimInstance Win32_Printer -Filter "Name='P2150FollowU'" | Invoke-CimMethod -MethodName SetDefaultPrinter | Out-Null
