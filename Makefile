# `make test` builds everything and runs all tests; `make start` runs the scripts in the engine
# stand-in on its example scenario.
SCRIPTS = bin/Debug/net48/Scripts.dll
ENGINE = bin/engine
DOTNET_BUILD = dotnet build -nologo -v q -clp:ErrorsOnly

all: scripts vbnc $(ENGINE)

scripts:
	$(DOTNET_BUILD) Scripts.csproj

vbnc:
	$(DOTNET_BUILD) src/vbnc/vbnc.vbproj

$(ENGINE): stubs/engine/engine.c
	mkdir -p bin
	cc -Wall -O2 -rdynamic -o $@ $< $$(pkg-config --cflags --libs mono-2)

test: all
	tests/run

start: all
	$(ENGINE) $(SCRIPTS) stubs/engine/example.txt

.PHONY: all scripts vbnc test start
