# The GeoIP C library and Debian's GeoIP country database, which IPtoCountry reads; nothing to start.
# packages: libgeoip1 geoip-database
start() { :; }
stop() { :; }
