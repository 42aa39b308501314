#!/bin/sh
# Runs the update installer (part 022) as the update manager starts it, on a package and an
# install description made for this run: the package's stub writes a file, and afterwards the
# installer's temporary folder (PWINSTALL under $TMPDIR) is gone.
#   sh 022_PWUpdateInstaller/run_installer_demo.sh
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd)
EXE="$ROOT/022_PWUpdateInstaller/src/bin/Debug/net48/PWUpdateInstaller.exe"
[ -f "$EXE" ] || dotnet build "$ROOT/022_PWUpdateInstaller/src/PWUpdateInstaller.csproj"
RUN=$(mktemp -d)
mkdir "$RUN/tmp"
printf '#!/bin/sh\necho "stub ran: $0" > "$1"\n' > "$RUN/install.sh"
(cd "$RUN" && python3 -c 'import zipfile; z = zipfile.ZipFile("demo.zip", "w"); z.write("install.sh", "setup/install.sh"); z.close()')
cat > "$RUN/demo.pwupd" <<EOF
<?xml version="1.0" encoding="utf-8"?>
<PWUPDATEMANAGER>
  <LOCALINSTALLITEM Id="demo" Caption="Demo package" State="ID_AVAILABLE" LocalFile="demo.zip">
    <INSTALL FileType="Zip" RequiresAdminRights="No" RequiresQuaneVelClose="Yes" Stub="/bin/sh" CmdLine="&quot;\$(PATH)/install.sh&quot; &quot;$RUN/installed.txt&quot;">
      <FILE Address="http://127.0.0.1/demo.zip" />
    </INSTALL>
  </LOCALINSTALLITEM>
</PWUPDATEMANAGER>
EOF
TMPDIR="$RUN/tmp" xvfb-run -a mono "$EXE" /UPDATEDESCRIPTION "$RUN/demo.pwupd"
cat "$RUN/installed.txt"
LEFT=$(ls -A "$RUN/tmp")
rm -rf "$RUN"
[ -z "$LEFT" ] || { echo "left in the temporary folder: $LEFT"; exit 1; }
echo "temporary folder removed"
