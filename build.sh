#!/bin/bash
# Builds IxriVia and lays out, under the folder given (default run/), what it runs with:
#   app/      the program's folder: IxriVia.exe, TorbenorRun.xml, the Torbenor-AP.exe stand-in
#             (1.0.0.0) and libwininet.so (stubs/wininet.c)
#   lib/      libwinpath.so (stubs/winpath.c), loaded with LD_PRELOAD, and the locale
#             ja_JP.SJIS, whose code page Shift_JIS is the one the program's texts are written in
#             (LOCPATH=lib LANG=ja_JP.SJIS, as on a Japanese Windows)
#   server/   the update server stand-in (stubs/UpdateServer)
#   package/  the update offered: TorbenorVer.txt (Shift_JIS), Torbenor-Update.zip and the same
#             zip as Torbenor-Update for the update from a folder
set -e
cd "$(dirname "$0")"
OUT="$(mkdir -p "${1:-run}" && cd "${1:-run}" && pwd)"
NEWVER="${NEWVER:-1.1.0.0}"
rm -rf "$OUT/app" "$OUT/lib" "$OUT/server" "$OUT/package" "$OUT/build"
mkdir -p "$OUT/lib" "$OUT/package/Torbenor-Update"

dotnet build -nologo -v q -c Release src/IxriVia.vbproj -o "$OUT/app"
dotnet build -nologo -v q -c Release stubs/Torbenor-AP -p:Version=1.0.0.0 -o "$OUT/app"
dotnet build -nologo -v q -c Release stubs/Torbenor-AP -p:Version="$NEWVER" -o "$OUT/build/ap"
dotnet build -nologo -v q -c Release stubs/UpdateServer -o "$OUT/server"
gcc -shared -fPIC -O2 -o "$OUT/app/libwininet.so" stubs/wininet.c
gcc -shared -fPIC -O2 -o "$OUT/lib/libwinpath.so" stubs/winpath.c -ldl
localedef --no-warnings=ascii -i ja_JP -f SHIFT_JIS "$OUT/lib/ja_JP.SJIS"

# The package holds its files without extension; the version file lists them from field 4 on.
cp "$OUT/build/ap/Torbenor-AP.exe" "$OUT/package/Torbenor-Update/Torbenor-AP"
cp src/TorbenorRun.xml "$OUT/package/Torbenor-Update/TorbenorRun"
(cd "$OUT/package" && python3 -c 'import shutil; shutil.make_archive("Torbenor-Update", "zip", ".", "Torbenor-Update")')
rm -r "$OUT/package/Torbenor-Update" "$OUT/build"
cp "$OUT/package/Torbenor-Update.zip" "$OUT/package/Torbenor-Update"
printf 'Torbenor\t%s\t%s\t%s\tTorbenor-AP\tTorbenorRun' "$NEWVER" "$(date +%Y/%m/%d)" \
    "Ver.$NEWVER の変更点: 画面の表示を改善しました。" | iconv -f UTF-8 -t SHIFT_JIS > "$OUT/package/TorbenorVer.txt"
