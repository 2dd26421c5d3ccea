# Sets up this machine as one of the sample appliances and exports the environment the kit
# runs in here (see README). Source it:  . stubs/env.sh source36|target102 [scratch folder]
# It copies stubs/<appliance> to the scratch folder (the registry, metabase and data are written
# to during a run), puts the scratch path in place of @APPLIANCE@ in the copied files, and points
# the stand-ins at the copy.
minonex_stubs=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
minonex_appliance=${1:-source36}
minonex_scratch=${2:-${TMPDIR:-/tmp}/minonex/$minonex_appliance}
rm -rf "$minonex_scratch"
mkdir -p "$minonex_scratch"
cp -r "$minonex_stubs/$minonex_appliance/." "$minonex_scratch/"
grep -rlI @APPLIANCE@ "$minonex_scratch" | while read -r f; do sed -i "s|@APPLIANCE@|$minonex_scratch|g" "$f"; done
export MONO_IOMAP=all
export MONO_REGISTRY_PATH="$minonex_scratch/registry"
export MINONEX_METABASE="$minonex_scratch/metabase.xml"
export MINONEX_CERTSTORE="$minonex_scratch/certstore"
export MINONEX_ACCOUNTS="$minonex_scratch/accounts.xml"
export MINONEX_CONFIGDB="$minonex_scratch/configdb"
export MINONEX_SYSTEMDIR="$minonex_scratch/system32"
case ":$PATH:" in *":$minonex_stubs/Notepad:"*) ;; *) export PATH="$minonex_stubs/Notepad:$PATH" ;; esac
