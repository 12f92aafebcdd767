# The web host of the two sites (site.sh at the root: nginx in front of fastcgi-mono-server4).
# Nothing to start here: WebPage.Open starts a site's host on its own port when a test opens a page.
# packages: nginx-light mono-fastcgi-server4 mono-devel curl
start() { :; }
stop() { :; }
