# Sourced by the start command (stubs/start.sh) and the test command (tests/run.sh): builds everything,
# starts the private database and the PDF printer queue, and sets up Mono for the backslash paths.
cd "$(dirname "${BASH_SOURCE[0]}")/.."
export TORTERIO_PGPORT=${TORTERIO_PGPORT:-55432}
dotnet build GarlaRen.sln -v q -nologo
bash stubs/db/start.sh
bash stubs/cups.sh
export MONO_IOMAP=all
