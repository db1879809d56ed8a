#!/bin/sh
# Makes a stand-in Windows Installer package (stubs/WindowsInstaller): a start line that hands the
# package to msiexec (as Windows' file type does), the product's properties, a blank line, then a
# zip of the files to install into TARGETDIR.
#   package.sh <folder of the files> <package.msi> <ProductName> <ProductCode> [ProductVersion]
set -e
python3 - "$@" <<'PY'
import io, os, sys, zipfile
folder, package, name, code = sys.argv[1:5]
version = sys.argv[5] if len(sys.argv) > 5 else "1.0.0"
files = io.BytesIO()
with zipfile.ZipFile(files, "w", zipfile.ZIP_DEFLATED) as z:
    for root, dirs, names in os.walk(folder):
        for n in names:
            p = os.path.join(root, n)
            z.write(p, os.path.relpath(p, folder))
with open(package, "wb") as f:
    f.write(f"#!/usr/bin/env msiexec\nProductName={name}\nProductCode={code}\nProductVersion={version}\n\n".encode())
    f.write(files.getvalue())
os.chmod(package, 0o755)
PY
