#!/bin/sh
# Lays out the data folder as the Windows installer would: VATPro/data under
# /usr/share/Valvatec Software/VAT Pro (Mono's CommonApplicationData), the blank database made
# from its SQL, an empty documents folder, and the other spellings the code uses for the same
# files and folders as symlinks. Files already there (the user's settings, mappings, add-ins) are
# kept; the program's settings.xml and the blank database are laid anew.
set -e
cd "$(dirname "$0")/VATPro/data"
D="/usr/share/Valvatec Software/VAT Pro"
mkdir -p "$D/UserDocs"
cp -Rn . "$D/"
cp Settings/xml/settings.xml "$D/Settings/xml/settings.xml"
rm -f "$D/Settings/Database/Blank VAT Pro.mdb"
sqlite3 "$D/Settings/Database/Blank VAT Pro.mdb" < "Settings/Database/Blank VAT Pro.sql"
ln -sfn Settings "$D/settings"
ln -sfn usersettings.xml "$D/Settings/xml/UserSettings.xml"
ln -sfn settings.xml "$D/Settings/xml/Settings.xml"
chmod -R a+rwX "$D"
