# Settings that point the program's fixed servers at the local stand-ins; sourced by the scripts.
# ADSI_SERVER: the server that every LDAP:// path binds to (serverless ones such as LDAP://rootDSE,
# and the code's fixed dc1.corp.example). CDOC_LDAP_SERVER: the server that replaces the
# certificate directory the code names (ldap.sk.ee, port 389).
port=${DIRECTORY_PORT:-3890}
export ADSI_SERVER=${ADSI_SERVER:-127.0.0.1:$port}
export CDOC_LDAP_SERVER=${CDOC_LDAP_SERVER:-$ADSI_SERVER}
# The code writes the certificate to TEMP\<cn>.cer; MONO_IOMAP lets Mono read such paths.
export TEMP=${TEMP:-/tmp}
export MONO_IOMAP=all
# Mono loads ole32 for COM activation from here: the CDoc COM server stand-in.
export LD_LIBRARY_PATH="$(pwd)/stubs/cdoc/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
