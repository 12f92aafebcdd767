# The runtime that the programs and sites run on; nothing to start.
# packages: mono-devel ca-certificates-mono
start() { :; }
stop() { :; }
