#!/bin/bash
# Builds and starts the frame program QuaneVel.exe under Xvfb with its settings in Mono's registry.
#   ./run-frame.sh [QuaneVel command-line switches, e.g. /PROJECT=file.pw6]
# NOBUILD=1 skips the build; XVFB=0 runs on the current $DISPLAY.
set -e
REPO="$(cd "$(dirname "$0")" && pwd)"
FRAMEDIR="$REPO/009_QuaneVel/src/bin/Debug/net48"
if [ "${NOBUILD:-0}" != "1" ]; then
  dotnet build "$REPO/009_QuaneVel/src/App.vbproj" -v q -nologo
  dotnet build "$REPO/SOLRIREL/SOLRIREL.csproj" -v q -nologo
  dotnet build "$REPO/019_PWCATALOGUE/src/PWCATALOGUE.vbproj" -v q -nologo
  dotnet build "$REPO/PWPROJECT/PWPROJECT.vbproj" -v q -nologo
  dotnet build "$REPO/021_PWDOFDT/src/PWDO_FDT.csproj" -v q -nologo
  dotnet build "$REPO/stubs/SimDtmFdt2/SimDtmFdt2.csproj" -v q -nologo
  dotnet build "$REPO/stubs/SimDtmFdt1/SimDtmFdt1.csproj" -v q -nologo
  dotnet build "$REPO/stubs/SimDtmFdt3/SimDtmFdt3.csproj" -v q -nologo
  dotnet build "$REPO/stubs/SimTransformer/SimTransformer.csproj" -v q -nologo
fi

# The stand-in DTMs installed where the FDT add-in's runtime searches them (settings/frame-registry.ini), by their
# deployments run by Mono's C# shell: FDT 2 (stubs/SimDtmFdt2) into build/dtm/Fdt2 (AdditionalFdt2DtmPath), the FDT 3
# installation (stubs/SimDtmFdt3: the DTM's and the CLR extension's manifests) into build/dtm/Fdt3 (LocalManifestRoot),
# FDT 1.2 (stubs/SimDtmFdt1) as COM classes into the registry of the frame (build/registry); the protocol transformer
# (stubs/SimTransformer) for FDT 1.2 and FDT 2 devices under each other into the FDT registry's protocol folder
# (/usr/share/FDT/Protocols), where that folder can be written.
SIMDTM="$REPO/stubs/SimDtmFdt2/bin/Debug/net48"
csharp -r:"$SIMDTM/Fdt.dll" -r:"$SIMDTM/SimDtmFdt2.dll" -e "SimDtmFdt2.SimDtmFdt2Deployment.Deploy(\"$REPO/build/dtm/Fdt2\");" > /dev/null
SIMDTM="$REPO/stubs/SimDtmFdt3/bin/Debug/net48"
csharp -r:"$SIMDTM/Fdt.dll" -r:"$SIMDTM/Fdt3.ClrExtension.dll" -r:"$SIMDTM/SimDtmFdt3.dll" -e "SimDtmFdt3.SimDtmFdt3Deployment.Deploy(\"$REPO/build/dtm/Fdt3\");" > /dev/null
SIMDTM="$REPO/stubs/SimDtmFdt1/bin/Debug/net48"
MONO_REGISTRY_PATH="$REPO/build/registry" csharp -r:"$SIMDTM/Ralronex.Fdt100.dll" -r:"$SIMDTM/SimDtmFdt1.dll" -e "SimDtmFdt1.SimDtmFdt1Deployment.Deploy();" > /dev/null
SIMDTM="$REPO/stubs/SimTransformer/bin/Debug/net48"
csharp -r:"$SIMDTM/Fdt.dll" -r:"$SIMDTM/SimTransformer.dll" -e "try { SimTransformer.SimTransformerDeployment.Deploy(SimTransformer.SimTransformerDeployment.RegistryFolder); } catch (System.UnauthorizedAccessException e) { System.Console.Error.WriteLine(\"Stand-in protocol transformer not installed: \" + e.Message); }" > /dev/null

# Mono keeps HKEY_LOCAL_MACHINE as one values.xml per key folder (lower-case names) below
# $MONO_REGISTRY_PATH/LocalMachine and HKEY_CURRENT_USER below $HOME/.mono/registry/CurrentUser;
# the settings file is written there, in the user's key only where the user has no value of its own.
export MONO_REGISTRY_PATH="$REPO/build/registry"
python3 - "$REPO/settings/frame-registry.ini" "$MONO_REGISTRY_PATH/LocalMachine" "$REPO" "$FRAMEDIR" "$HOME/.mono/registry/CurrentUser" <<'PY'
import os, sys
from xml.sax.saxutils import escape, quoteattr
ini, machine, repo, framedir, user = sys.argv[1:6]
keys, key = {}, None
for line in open(ini, encoding="utf-8"):
    line = line.strip()
    if not line or line.startswith(";"):
        continue
    if line.startswith("[") and line.endswith("]"):
        key = line[1:-1]
        keys.setdefault(key, [])
        continue
    name, _, value = line.partition("=")
    keys[key].append((name.strip(), value.strip().replace("$(REPO)", repo).replace("$(FRAMEDIR)", framedir)))
for key, values in keys.items():
    root = machine
    if key.startswith("HKEY_CURRENT_USER\\"):
        root, key = user, key[len("HKEY_CURRENT_USER\\"):]
    folder = os.path.join(root, *key.lower().split("\\"))
    os.makedirs(folder, exist_ok=True)
    path = os.path.join(folder, "values.xml")
    old = {}
    if os.path.exists(path):
        import xml.etree.ElementTree as ET
        for v in ET.parse(path).getroot():
            old[v.get("name")] = (v.get("type"), v.text or "")
    for name, value in values:
        if root == user and name in old:
            continue
        if value.startswith("dword:"):
            old[name] = ("int", value[6:])
        else:
            old[name] = ("string", value)
    with open(path, "w", encoding="utf-8") as f:
        f.write("<values>\n")
        for name, (typ, value) in old.items():
            f.write("<value name=%s\ntype=%s>%s</value>\n" % (quoteattr(name), quoteattr(typ), escape(value)))
        f.write("</values>\n")
PY

export MONO_IOMAP=all
cd "$FRAMEDIR"
if [ "${XVFB:-1}" = "1" ]; then
  exec xvfb-run -a -s "-screen 0 1280x1024x24" mono QuaneVel.exe "$@"
else
  exec mono QuaneVel.exe "$@"
fi
