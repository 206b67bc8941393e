#!/bin/sh
# Stand-in for the registry key that the suite normally writes (HKCU\Software\CyvaTor GmbH\PSCS\3.x): when the
# key is missing, writes COMPORT (default COM1, the actuator stand-in's port) and Language (default 2, English)
# into Mono's registry, which keeps HKCU under ~/.mono/registry.
key="$HOME/.mono/registry/CurrentUser/software/cyvator gmbh/pscs/3.x"
if [ ! -f "$key/values.xml" ]; then
    mkdir -p "$key"
    printf '<values>\n<value name="COMPORT" type="string">%s</value>\n<value name="Language" type="int">%s</value>\n</values>\n' \
        "${COMPORT:-COM1}" "${LANGUAGE:-2}" > "$key/values.xml"
fi
